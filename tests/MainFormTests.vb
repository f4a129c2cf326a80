Imports System.Reflection

Public Class MainFormTests

    Private Shared Function Shown() As MainForm
        Dim form As New MainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Shared Function Field(form As MainForm, name As String) As Object
        Return GetType(MainForm).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    <Fact>
    Public Sub WindowStartsWithItsControls()
        Using form = Shown()
            Assert.Equal("WCM Utility", form.Text)
            Assert.Equal(8, form.ComboBox_Model.Items.Count)
            Assert.True(form.ListView_Module.OwnerDraw)
            Assert.Equal("0", form.TB_TIME_MARK.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TimeButtonsStepAndStopAtTheirLimits()
        Using form = Shown()
            form.BT_TIME_DEC.PerformClick()
            Assert.Equal("0", form.TB_TIME_MARK.Text)
            form.BT_TIME_INC.PerformClick()
            Assert.Equal("5", form.TB_TIME_MARK.Text)
            For n = 1 To 12 : form.BT_TIME_INC.PerformClick() : Next
            Assert.Equal("60", form.TB_TIME_MARK.Text)
            form.BT_TIME_INC_FAST.PerformClick()
            Assert.Equal("120", form.TB_TIME_MARK.Text)
            For n = 1 To 9 : form.BT_TIME_INC_FAST.PerformClick() : Next
            Assert.Equal("600", form.TB_TIME_MARK.Text)
            form.BT_TIME_DEC_FAST.PerformClick()
            Assert.Equal("540", form.TB_TIME_MARK.Text)
            form.BT_TIME_DEC.PerformClick()
            Assert.Equal("535", form.TB_TIME_MARK.Text)
            For n = 1 To 9 : form.BT_TIME_DEC_FAST.PerformClick() : Next
            Assert.Equal("0", form.TB_TIME_MARK.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FileSaveComposesTheLogFileNameOrMarksPending()
        Using form = Shown()
            Dim day = Format(Date.Now, "yyyyMMdd_")
            form.CheckBox_FILE_SAVE.Checked = True
            Assert.Matches("^" & day & "\d{3,6}\.csv$", CStr(Field(form, "_fileName")))
            form.CheckBox_FILE_SAVE.Checked = False
            Assert.Equal(12, Field(form, "_pendingState"))
        End Using
    End Sub

    Private Shared Function TableRows(form As MainForm, model As Integer) As String()
        form.ComboBox_Model.SelectedIndex = model
        Return form.ListView_Module.Items.Cast(Of ListViewItem)().Select(Function(row) String.Join(" ", row.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(cell) cell.Text))).ToArray()
    End Function

    <Fact>
    Public Sub ChoosingAModelListsItsRows()
        Using form = Shown()
            Assert.Equal({"0000001 A0001 DVT", "0000002 A0002 PVT", "0000003 A0003 MP"}, TableRows(form, 1))
            Assert.Equal({"00000001 B0001 MP", "00000002 B0002 ES", "00000003 B0003 QS", "00000004 B0004 EVT"}, TableRows(form, 5))
        End Using
    End Sub

    <Fact>
    Public Sub ModelsSplitBetweenTheOlderAndNewerTable()
        Using form = Shown()
            Assert.Equal("0000001 A0001 EVT", TableRows(form, 0)(0))
            Assert.Equal("00000001 B0001 EVT", TableRows(form, 2)(0))
            Assert.Equal("00000001 B0001 DVT", TableRows(form, 3)(0))
            Assert.Equal("00000001 B0001 QS", TableRows(form, 7)(0))
        End Using
    End Sub

End Class
