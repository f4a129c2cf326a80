Imports System.Reflection

Public Class MainFormTests

    ''' <summary>
    ''' Show raises Load and DoEvents handles pending window messages, so the form is laid out
    ''' before a test reads its controls.
    ''' </summary>
    Private Shared Function Shown() As MainForm
        Dim form As New MainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' GetField gives Nothing for a wrong name, and GetValue then throws, so a renamed private
    ''' field fails the test at this call.
    ''' </summary>
    Private Shared Function Field(form As MainForm, name As String) As Object
        Return GetType(MainForm).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    <Fact>
    Public Sub WindowStartsWithItsControls()
        Using form = Shown()
            Assert.Equal("WCM Utility", form.Text)
            ' Eight items match the cases 0 to 7 that OnEnterClicked accepts. OwnerDraw must be on
            ' for the ListView's DrawItem, DrawSubItem and DrawColumnHeader events to be raised at
            ' all.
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
            ' Traced: 5 plus twelve steps of 5 reaches 65, clamped to 60; one fast step gives 120,
            ' past the single-step limit; nine more give 660, clamped to 600. Later, 535 less nine
            ' steps of 60 is -5, clamped to 0.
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
            ' Hour, minute and second are unpadded, so they add 3 to 6 digits. For example,
            ' 9:05:03 adds "953".
            Assert.Matches("^" & day & "\d{3,6}\.csv$", CStr(Field(form, "_fileName")))
            form.CheckBox_FILE_SAVE.Checked = False
            ' Unchecking never builds a name; it only sets the pending state.
            Assert.Equal(12, Field(form, "_pendingState"))
        End Using
    End Sub

    Private Shared Function TableRows(form As MainForm, model As Integer) As String()
        ' Setting SelectedIndex raises SelectedIndexChanged, so OnChannelChanged rebuilds the list
        ' before the rows are read. Each row is joined as row number, serial and stage.
        form.ComboBox_Model.SelectedIndex = model
        Return form.ListView_Module.Items.Cast(Of ListViewItem)().Select(Function(row) String.Join(" ", row.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(cell) cell.Text))).ToArray()
    End Function

    <Fact>
    Public Sub ChoosingAModelListsItsRows()
        Using form = Shown()
            ' Index 1 uses the older table with 7-digit row numbers, and index 5 uses the newer
            ' one with 8 digits and stage row 3, which is 5 minus 2.
            Assert.Equal({"0000001 A0001 DVT", "0000002 A0002 PVT", "0000003 A0003 MP"}, TableRows(form, 1))
            Assert.Equal({"00000001 B0001 MP", "00000002 B0002 ES", "00000003 B0003 QS", "00000004 B0004 EVT"}, TableRows(form, 5))
        End Using
    End Sub

    <Fact>
    Public Sub ModelsSplitBetweenTheOlderAndNewerTable()
        Using form = Shown()
            ' Indices 0 and 1 share serial numbers but read different stage rows. Indices 2, 3 and
            ' 7 read rows 0, 1 and 5 of the newer stages.
            Assert.Equal("0000001 A0001 EVT", TableRows(form, 0)(0))
            Assert.Equal("00000001 B0001 EVT", TableRows(form, 2)(0))
            Assert.Equal("00000001 B0001 DVT", TableRows(form, 3)(0))
            Assert.Equal("00000001 B0001 QS", TableRows(form, 7)(0))
        End Using
    End Sub

    ''' <summary>Clicks the button, closes the message box that the click shows and returns its text.</summary>
    Private Shared Function MessageOf(button As Button) As String
        Dim text As String = Nothing
        ' MessageBox.Show blocks inside its own modal loop, so this timer is started before the
        ' click and ticks inside that loop. It reads the box's text and closes it, which lets
        ' PerformClick return. If no box appears, the result stays Nothing.
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                        If box Is Nothing Then Return
                                        ' Mono's message box draws its text itself and keeps it in this field.
                                        text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                        box.Close()
                                    End Sub
            closer.Start()
            button.PerformClick()
        End Using
        Return text
    End Function

    ''' <summary>
    ''' Tests that open a port need this name among those GetPortNames returns.
    ''' </summary>
    Private Const StandInPort = "/dev/ttyUSB0"

    ''' <summary>Chooses a model, lists the ports with Enter and opens the stand-in port with the LED button.</summary>
    Private Shared Function WithPortOpen() As MainForm
        Dim form = Shown()
        form.ComboBox_Model.SelectedIndex = 0
        form.BT_Enter.PerformClick()
        form.ComboBox_PortName.SelectedItem = StandInPort
        ' No message means the open completed without reaching the Catch.
        Assert.Null(MessageOf(form.Bt_COM_OPEN))
        Return form
    End Function

    Private Shared Function LedColor(form As MainForm) As Integer
        ' Only the corner pixel is compared, which is enough to tell the filled red image from the
        ' empty one.
        Return CType(form.LED_PictureBox_OFF.Image, Bitmap).GetPixel(0, 0).ToArgb()
    End Function

    Private Shared Sub AssertChartReset(form As MainForm, since As Date)
        Dim chart = form.Controls.OfType(Of DataVisualization.Charting.Chart)().Single()
        Dim axis = chart.ChartAreas(0).AxisX
        Assert.InRange(axis.Minimum, since.ToOADate(), Now.ToOADate())
        ' The window width is compared after rounding to one decimal place, and the single point
        ' at 22 comes from UpdateChartSeries.
        Assert.Equal(8.0, (Date.FromOADate(axis.Maximum) - Date.FromOADate(axis.Minimum)).TotalSeconds, 1)
        Assert.Equal(22.0, chart.Series(0).Points.Single().Value)
    End Sub

    <Fact>
    Public Sub EnterShowsTheModelListsThePortsAndResetsTheChart()
        Using form = Shown()
            ' SelectedIndex is still -1 here, which OnEnterClicked treats as no model.
            form.BT_Enter.PerformClick()
            Assert.Equal("WCM Utility (Model is not selected)", form.Text)
            form.ComboBox_Model.SelectedIndex = 3
            Dim since = Now
            ' This passes only if at least one port exists, because with none, setting
            ' SelectedIndex to 0 throws into the Catch and the chart is not reset.
            form.BT_Enter.PerformClick()
            Assert.Equal("BD150x-02(D65)", form.LB_Model_Show.Text)
            Assert.Contains(StandInPort, form.ComboBox_PortName.Items.Cast(Of String)())
            Assert.Equal(0, form.ComboBox_PortName.SelectedIndex)
            Assert.True(form.TB_InstrumentInfo.Visible)
            AssertChartReset(form, since)
        End Using
    End Sub

    <Fact>
    Public Sub LedOpensTheSelectedPortAndStartsPolling()
        ' The start time is taken before WithPortOpen, since both Enter and the LED click reset
        ' the chart and the check covers the later one.
        Dim since = Now
        Using form = WithPortOpen()
            Assert.True(form.SerialPort1.IsOpen)
            Assert.True(form.Bt_Find_COM.Enabled And form.Bt_PowerOn.Enabled And form.Bt_PowerOff.Enabled)
            Assert.Equal(Color.Red.ToArgb(), LedColor(form))
            Assert.Equal(300, form.TMR_Get_RGB_Intensity.Interval)
            Assert.True(form.TMR_Get_RGB_Intensity.Enabled And form.Timer_Chart.Enabled)
            AssertChartReset(form, since)
        End Using
    End Sub

    <Fact>
    Public Sub LedWithNoPortShowsItsMessage()
        Using form = Shown()
            ' Without Enter the port list is empty, so OnStartClicked takes its Else branch and
            ' shows this message rather than the Catch message.
            Assert.Equal("Cannpt Find Avaiable COM Port, please connect serial cable to the Power supply", MessageOf(form.Bt_COM_OPEN))
            Assert.False(form.SerialPort1.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub FindComClosesThePortAndListsThePortsAgain()
        Using form = WithPortOpen()
            ' This message is the one shown when at least one port is found.
            Assert.Equal("Please Click LED Button to Start", MessageOf(form.Bt_Find_COM))
            Assert.False(form.SerialPort1.IsOpen)
            Assert.Equal(Color.White.ToArgb(), LedColor(form))
            Assert.Equal(IO.Ports.SerialPort.GetPortNames(), form.ComboBox_PortName.Items.Cast(Of String)())
            Assert.Equal(0, form.ComboBox_PortName.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub CloseButtonClosesThePortAndStopsTheTimers()
        Using form = WithPortOpen()
            ' The control is disabled first so that the close handler visibly enables it again.
            form.BAUDRATE_select.Enabled = False
            form.Bt_COM_CLOSE.PerformClick()
            Assert.False(form.SerialPort1.IsOpen)
            Assert.True(form.BAUDRATE_select.Enabled)
            Assert.NotNull(form.PIC_MAIN.Image)
            Assert.Equal("COM port closed", form.TL_STATS.Text)
            Assert.False(form.TMR_Get_RGB_Intensity.Enabled Or form.Timer_Chart.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowClosesThePort()
        Using form = WithPortOpen()
            ' Close raises FormClosing, whose handler closes the port.
            form.Close()
            Assert.False(form.SerialPort1.IsOpen)
        End Using
    End Sub

End Class
