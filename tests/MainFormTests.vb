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

End Class
