' Handles model selection, serial-port discovery and the live chart for the main form. Picking a
' model index fills ListView_Module with per-module serial numbers and stages from one of two
' tables, and sets _selectedChannel and _lastSample. The Enter button shows the chosen model name,
' lists the ports and resets the chart. The refresh button rebuilds the port list. The LED button
' reopens SerialPort1, starts TMR_Get_RGB_Intensity at 300 ms, resets the chart and then starts
' Timer_Chart. Both chart resets call ConfigureChartAxes before UpdateChartSeries, so the fresh
' axis window exists before the first point is plotted.
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Chart初始化
    Public Sub ConfigureChartAxes()
        ' Sets up a time-based X axis with one label per second and a fixed view that cannot be
        ' zoomed. It also starts a fresh recording by clearing _ampereReadings and stamping
        ' _recordStartTime, so calling it again discards the earlier record.
        Me.Chart1.ChartAreas(0).AxisX.IsStartedFromZero = False
        Me.Chart1.ChartAreas(0).AxisX.ScaleView.Zoomable = False
        Me.Chart1.Series(0).XValueType = DataVisualization.Charting.ChartValueType.DateTime
        Me.Chart1.ChartAreas(0).AxisX.ScaleView.SizeType = DataVisualization.Charting.DateTimeIntervalType.Seconds                 'X軸顯示的時間單位
        Me.Chart1.ChartAreas(0).AxisX.IntervalAutoMode = DataVisualization.Charting.IntervalAutoMode.FixedCount
        Me.Chart1.ChartAreas(0).AxisX.IntervalType = DataVisualization.Charting.DateTimeIntervalType.Seconds                        'X軸的時間間隔為秒
        Me.Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "HH:mm:ss.f"                                                              'X軸的時間格式為時:分:秒.毫秒
        Me.Chart1.ChartAreas(0).AxisX.Interval = 1                                                                                  'X軸的時間間隔為1秒
        Me.Chart1.Series(0).BorderWidth = 3                                                                                         'Series0的線條寬度為3
        _ampereReadings = New List(Of Decimal)
        _recordStartTime = Date.Now()
        ' The axis bounds are OLE Automation dates spanning 8 seconds from now. If now is
        ' 12:00:00, the axis runs to 12:00:08 and the 1-second interval gives about nine labels.
        ' Now is read again here, so these bounds can trail _recordStartTime by a few ticks.
        Me.Chart1.ChartAreas(0).AxisX.Minimum = Now.ToOADate()
        Me.Chart1.ChartAreas(0).AxisX.Maximum = Now.AddSeconds(8).ToOADate()
    End Sub

    Public Sub UpdateChartSeries()
        ' Clearing the points first means the series holds exactly one point after this call. That
        ' point is the value 22 at the current time, plotted against a Y axis capped at 40.
        Me.Chart1.Series(0).Points.Clear()
        Me.Chart1.ChartAreas(0).AxisY.Maximum = 40
        Chart1.Series(0).Points.AddXY(Now.ToOADate(), 22)
    End Sub

    '負責繪製ListView的Item
    Private Sub OnDrawItem(ByVal sender As Object, ByVal e As DrawListViewItemEventArgs) Handles ListView_Module.DrawItem
        ' 宣告為True時, 由作業系統來重寫此ListItem 也就是永遠顯示原本的顏色
        e.DrawDefault = True
    End Sub

    '負責繪製ListView的顯示內容
    Private Sub OnDrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles ListView_Module.DrawSubItem
        ' Items and sub-items keep the system's default look, so the column header is the only
        ' part this form draws itself.
        e.DrawDefault = True
    End Sub

    '負責繪製ListView 的標題欄
    Private Sub OnDrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) Handles ListView_Module.DrawColumnHeader
        ' Fills the header cell with the menu brush, then outlines it. The outline uses a fixed
        ' top of 1 instead of e.Bounds.Y while keeping the full bounds height.
        e.Graphics.FillRectangle(SystemBrushes.Menu, e.Bounds)
        e.Graphics.DrawRectangle(SystemPens.GradientInactiveCaption, (New Rectangle(e.Bounds.X, 1, e.Bounds.Width, e.Bounds.Height)))
        Dim str As String
        str = ListView_Module.Columns(e.ColumnIndex).Text()
        Dim flags As TextFormatFlags
        flags = TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter                    ' 控制了文字要從中央開始顯示
        ' The header text is drawn in black with the list's own font, centred both ways on a
        ' single line within the cell bounds.
        TextRenderer.DrawText(e.Graphics, str, ListView_Module.Font, e.Bounds, Color.Black, flags)            ' 真正把字寫上去
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch, with one row per module numbered from 1. The serial-number
    ''' and stage arrays are read from index 1, so row i-1 shows element i. If version matches
    ''' neither model constant, the list is left empty.
    ''' </summary>
    Private Sub PopulateTable(version As Object)
        ListView_Module.Items.Clear()
        Dim listView1 As ListViewItem
        If version = previous_model Then                                                                                   ' 如果是Old版本
            For i As Integer = 1 To PT_TOTAL_NUM
                ' Pads the row number to 7 digits for the older table, so 12 becomes "0000012".
                ' The newer table below pads to 8 digits, giving "00000012".
                listView1 = New ListViewItem(Format(i, "0").PadLeft(7, "0"))
                ListView_Module.Items.Add(listView1)
                ListView_Module.Items(i - 1).SubItems.Add(_previousSerialNumbers(i))                  '秀出 SerialNumber
                ' The older stage table is indexed directly by the selected channel (0 or 1) and
                ' then by module position.
                ListView_Module.Items(i - 1).SubItems.Add(_previousStages(_selectedChannel, i))                    ' 秀出Module 階段資料
            Next
        ElseIf version = lateset_model Then                                                                                'New版本
            For j As Integer = 1 To LATESET_PT_TOTAL_NUM
                listView1 = New ListViewItem(Format(j, "0").PadLeft(8, "0"))
                ListView_Module.Items.Add(listView1)
                ListView_Module.Items(j - 1).SubItems.Add(_latestSerialNumbers(j))
                ' The newer table's first index is the channel minus 2, so channel 2 maps to row 0
                ' of _latestStages.
                ListView_Module.Items(j - 1).SubItems.Add(_latestStages(_selectedChannel - 2, j))
            Next
        End If
    End Sub

    Private Sub OnChannelChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_Model.SelectedIndexChanged
        ' The combo box index doubles as the channel number. Indexes up to 1 use the older table
        ' and set _lastSample to 0. Higher indexes use the newer table and set _lastSample to 1.
        ' Index 3, for example, reads row 1 of _latestStages.
        _selectedChannel = ComboBox_Model.SelectedIndex
        Select Case _selectedChannel
            Case Is <= 1
                PopulateTable(previous_model)
                _lastSample = 0
            Case Else
                PopulateTable(lateset_model)
                _lastSample = 1
        End Select
    End Sub

    '按鈕 Enter 負責判斷所選的Model 並掃描串口
    Private Sub OnEnterClicked(sender As Object, e As EventArgs) Handles BT_Enter.Click
        ' Indexes 0 to 7 each echo the item at the same index into LB_Model_Show. Any other index
        ' clears the label and reports the missing model in the form's title bar instead of
        ' scanning ports.
        Dim modelSelected = True
        Select Case ComboBox_Model.SelectedIndex
            Case 0                                                                                                       'SW3
                LB_Model_Show.Text = ComboBox_Model.GetItemText(ComboBox_Model.Items(0))            '秀出選項
            Case 1                                                                                                       'PD150x
                LB_Model_Show.Text = ComboBox_Model.GetItemText(ComboBox_Model.Items(1))            '秀出選項
            Case 2                                                                                                       'PD150x-30
                LB_Model_Show.Text = ComboBox_Model.GetItemText(ComboBox_Model.Items(2))            '秀出選項
            Case 3                                                                                                       'BD150x-02(D65)
                LB_Model_Show.Text = ComboBox_Model.GetItemText(ComboBox_Model.Items(3))            '秀出選項
            Case 4                                                                                                       'BD150x-02(D75)
                LB_Model_Show.Text = ComboBox_Model.GetItemText(ComboBox_Model.Items(4))            '秀出選項
            Case 5                                                                                                       'BD150x-05(D75)
                LB_Model_Show.Text = ComboBox_Model.GetItemText(ComboBox_Model.Items(5))            '秀出選項
            Case 6                                                                                                       'PD150x-02
                LB_Model_Show.Text = ComboBox_Model.GetItemText(ComboBox_Model.Items(6))            '秀出選項
            Case 7                                                                                                       'PD150x-05
                LB_Model_Show.Text = ComboBox_Model.GetItemText(ComboBox_Model.Items(7))            '秀出選項
            Case Else
                modelSelected = False
                LB_Model_Show.Text = ""
        End Select
        If modelSelected = True Then
            Try                                                                                                         '測試有串口才讓他繼續
                Dim ComPort As String                                                                                                   '這是做什麼的變數 防止要掃串口
                ' Lists the port names the system currently reports and copies them one by one
                ' into the port combo box, replacing any earlier entries.
                Dim ArrayComPortsNames() As String = IO.Ports.SerialPort.GetPortNames()                                                '取名稱為上述模式系統內存在的串口   GetPortNames()顯示連接到Pc的所有串口
                Dim PortIndex As Integer = 0                                                                                           '索引值 顯示第x的串口
                ComboBox_PortName.Items.Clear()
                Do Until PortIndex = ArrayComPortsNames.Length                                                                            '迴圈 終止步驟
                    ComPort = ArrayComPortsNames(PortIndex)
                    ComboBox_PortName.Items.Add(ComPort)                                                                 '設定下拉選項到串口欄位
                    PortIndex += 1
                Loop
                ' When no port was found, setting index 0 on an empty list throws. Control then
                ' jumps to the Catch, so the info box stays hidden, the chart is not reset and the
                ' message is shown instead.
                ComboBox_PortName.SelectedIndex = 0
                TB_InstrumentInfo.Visible = True
                ConfigureChartAxes()
                UpdateChartSeries()
            Catch EWx As Exception
                Dim result As DialogResult = MessageBox.Show("Cannot Find Avaiable COM Port, please click LED Button to start")     '彈出視窗
            End Try
        Else
            Me.Text = "WCM Utility (Model is not selected)"
        End If
    End Sub

    Private Sub OnRefreshPorts(sender As Object, e As EventArgs) Handles Bt_Find_COM.Click
        ' An open port is closed before rescanning, and the LED image goes back to the empty green
        ' circle so it matches the closed state.
        If SerialPort1.IsOpen Then                                                                        '測試串口是否已經開啟
            SerialPort1.Close()                                                                           '關閉串口
            LED_PictureBox_OFF.Image = DirectCast(My.Resources.ResourceManager.GetObject("Green_Round_Empty"), Image)       '將Form上LED圖片設為 空圓圈
        End If
        ComboBox_PortName.Items.Clear()
        Dim ComPort As String                                                                            '這是做什麼的變數 防止要掃串口
        Dim ArrayComPortsNames() As String = IO.Ports.SerialPort.GetPortNames()                          '取名稱為上述模式系統內存在的串口   GetPortNames()顯示連接到Pc的所有串口
        Dim PortIndex As Integer = 0                                                                                ' 索引值 顯示第x的串口
        Do Until PortIndex = ArrayComPortsNames.Length                                                              '迴圈 終止步驟
            ComPort = ArrayComPortsNames(PortIndex)
            ComboBox_PortName.Items.Add(ComPort)               '設定下拉選項到串口欄位
            PortIndex += 1
        Loop
        ' The two branches cover every count. With at least one port, the first is preselected and
        ' the user is told to press the LED button. With none, the user is asked to connect the
        ' cable.
        If ComboBox_PortName.Items.Count > 0 Then                        '找到至少一個串口
            ComboBox_PortName.SelectedIndex = 0                           '將串口欄位初始化為0
            Dim result As DialogResult = MessageBox.Show("Please Click LED Button to Start", "COM Port")     '彈出視窗
        ElseIf ComboBox_PortName.Items.Count = 0 Then                    ' 完全找不到串口的時候
            Dim result As DialogResult = MessageBox.Show("Cannpt Find Avaiable COM Port, please connect serial cable to the Power supply")     '彈出視窗
        End If
    End Sub

    ' 開定時器和串口
    Private Sub OnStartClicked(sender As Object, e As EventArgs) Handles Bt_COM_OPEN.Click
        Try
            ' Pressing the button while the port is open closes it and says so, then carries on to
            ' reopen the selected port below, so the button acts as a restart rather than an off
            ' switch.
            If SerialPort1.IsOpen Then                                                   '找到串口且已開啟
                SerialPort1.Close()                                                      '關閉串口
                Dim result As DialogResult = MessageBox.Show("LED Button is Stopped to Closed.")
            End If
            If ComboBox_PortName.Items.Count > 0 Then                                    '如果所有串口都設定都設定大於0
                ' Uses the combo box selection as the port name. Open and the two discards run in
                ' this order, so bytes left from an earlier session are dropped before the timers
                ' start polling.
                SerialPort1.PortName = ComboBox_PortName.SelectedItem.ToString()         '以下拉式選單所選的名字作為串口名字
                SerialPort1.Open()                                                       '打開串口
                SerialPort1.DiscardInBuffer()                                            '設定為丟棄接收字元緩沖器的數據
                SerialPort1.DiscardOutBuffer()                                           '設定為丟棄傳輸字元緩沖器的數據
                ' The power buttons and port-refresh button are enabled only after Open succeeds.
                ' The LED switches to the full red circle at the same point.
                Bt_Find_COM.Enabled = True                                               '可按下 找到串口鈕
                Bt_PowerOn.Enabled = True                                                '可按下 開啟電源Form上的按鈕
                Bt_PowerOff.Enabled = True                                               '可按下 關閉電源Form上的按鈕
                LED_PictureBox_OFF.Image = DirectCast(My.Resources.ResourceManager.GetObject("Red_Round_Full"), Image)          ' 設定為實心紅圈
                ' Stops a running timer before resetting its interval and restarting it, so
                ' polling begins at a clean 300 ms cycle.
                If TMR_Get_RGB_Intensity.Enabled Then                                    '測試定時器是否在進行
                    TMR_Get_RGB_Intensity.Stop()
                End If
                TMR_Get_RGB_Intensity.Interval = 300                                     '設定 Timer間隔
                TMR_Get_RGB_Intensity.Start()                                            '開始 Timer
                ' The chart is reset before Timer_Chart starts, so the timer's first tick sees the
                ' new 8-second axis window and the single seed point.
                ConfigureChartAxes()
                UpdateChartSeries()
                Timer_Chart.Start()
            Else
                Dim result As DialogResult = MessageBox.Show("Cannpt Find Avaiable COM Port, please connect serial cable to the Power supply")     '彈出視窗
            End If
        Catch ex As Exception
            ' Any exception in the block, such as a failed Open, lands here. Steps after the
            ' failing call are skipped, so the buttons, LED and timers keep their earlier state.
            Dim result As DialogResult = MessageBox.Show("Cannpt Find Avaiable COM Port, please click LED Button to start")     '彈出視窗
        End Try
    End Sub

End Class
