Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

<CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' ModeRecord and ModeMeasure are distinct values so that a single Integer can hold either
    ''' mode.
    ''' </summary>
    Private Const ModeRecord As Integer = 1
    Private Const ModeMeasure As Integer = 2
    Private Const StepNone As Byte = 0
    Private Const StepFirst As Byte = 1
    Private Const StepSecond As Byte = 2
    Private Const StepThird As Byte = 3
    ''' <summary>
    ''' These values are matched against the first CSV field in New. The field is a String and the
    ''' constant is an Integer, so VB compares them as numbers: "1.0" also matches lateset_model,
    ''' and a non-numeric field throws InvalidCastException.
    ''' </summary>
    Private Const previous_model As Integer = 0
    Private Const lateset_model As Integer = 1
    ' Seconds that the time buttons add or take away: single steps stay within MIN_TIME_VALUE to
    ' MAX_TIME_VALUE, fast steps within the _BIG limits.
    Private Const INCREMENT_TIME_SEC As Short = 5
    Private Const MIN_TIME_VALUE As Short = 0
    Private Const MAX_TIME_VALUE As Short = 60
    Private Const INCREMENT_TIME_SEC_BIG As Short = 60
    Private Const MIN_TIME_VALUE_BIG As Short = 0
    Private Const MAX_TIME_VALUE_BIG As Short = 600
    ''' <summary>
    ''' Integer division gives 60 \ 5 = 12, the number of single steps from MIN_TIME_VALUE to
    ''' MAX_TIME_VALUE.
    ''' </summary>
    Private Const MAX_TIME_VALUE_COUNT As Integer = MAX_TIME_VALUE \ INCREMENT_TIME_SEC
    ' Row counts of the two module tables, read from modules.csv.
    Dim PT_TOTAL_NUM As Integer
    Dim LATESET_PT_TOTAL_NUM As Integer
    Dim _portStatusCode As Byte
    Dim _selectedChannel As Integer
    Dim _recordThread As Threading.Thread
    Dim _comPortName As String
    Dim _ampereValue As Decimal
    Dim _previousSerialNumbers As String()
    Dim _latestSerialNumbers As String()
    Dim _previousStages As String(,)
    Dim _latestStages As String(,)
    ''' <summary>
    ''' UShort holds 0 to 65535; with VB's default overflow checking, incrementing past 65535 throws
    ''' instead of wrapping to 0.
    ''' </summary>
    Dim _frameCounter As UShort
    Dim _receiveBuffer As Byte()
    Dim _receivedBytes As List(Of Byte)
    Dim _sampleCount As Integer
    Dim _lastSample As Integer
    Dim _sendBuffer As Byte()
    Dim _timeoutCount As Integer
    Dim _isLogging As Boolean
    Dim _fileWriter As StreamWriter
    Dim _operatorName As String
    Dim _fileName As String
    Dim _ampereReadings As List(Of Decimal)
    Dim _recordStartTime As DateTime
    Dim _maxAmpere As Single
    Dim _minAmpere As Single
    Dim _counterValue As Short
    Dim _pendingState As Integer
    Dim _modelIndex As Integer
    Private _componentContainer As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields; assigning a new instance moves those
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents _comboBoxModel As ComboBox
    Friend WithEvents _modelSelectPanel As Panel
    Friend WithEvents _buttonEnter As Button
    Friend WithEvents _listViewModule As ListView
    Friend WithEvents _ampereLabel As Label
    Friend WithEvents _infoLabel As Label
    Friend WithEvents _labelRecord As Label
    Friend WithEvents _checkBoxFileSave As CheckBox
    Friend WithEvents _buttonFindCom As Button
    Friend WithEvents _pictureBoxPortStatus As PictureBox
    Friend WithEvents _buttonComClose As Button
    Friend WithEvents _buttonComOpen As Button
    Friend WithEvents _comPortComboBox As ComboBox
    Friend WithEvents _ampereChart As DataVisualization.Charting.Chart
    Friend WithEvents _buttonTimeInc As Button
    Friend WithEvents _buttonTimeDec As Button
    Friend WithEvents _labelTimeInterval As Label
    Friend WithEvents _buttonTimeDecFast As Button
    Friend WithEvents _buttonTimeIncFast As Button
    ''' <summary>
    ''' SerialPort raises DataReceived on a thread-pool thread, so a handler must update controls
    ''' through Invoke.
    ''' </summary>
    Friend WithEvents _serialPort As IO.Ports.SerialPort
    ''' <summary>
    ''' Timer resolves to System.Windows.Forms.Timer here because System.Threading is not imported,
    ''' so its Tick runs on the UI thread and may touch controls directly.
    ''' </summary>
    Friend WithEvents _timeoutTimer As Timer
    Friend WithEvents _chartTimer As Timer
    Friend WithEvents _decorPictureBox As PictureBox
    Friend WithEvents _detailLabel As Label
    Friend WithEvents _labelSelectedModel As Label

    ''' <summary>
    ''' The CSV path is relative, so it resolves against the process's current directory. If the
    ''' file is missing, File.ReadAllLines throws and the form cannot be constructed.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' modules.csv, beside the program: a header, then per row its table (previous_model or
        ' lateset_model), its serial number and the stage value of each model that reads that table.
        Dim rows = File.ReadAllLines("modules.csv").Skip(1).Select(Function(line) line.Split(","c)).ToArray()
        ' Rows tagged with any other value go into neither table and are silently dropped.
        Dim oldRows = rows.Where(Function(r) r(0) = previous_model).ToArray()
        Dim newRows = rows.Where(Function(r) r(0) = lateset_model).ToArray()
        ' The counts match the tables' row counts. Because ReadTable leaves index 0 empty, the
        ' last filled index of each array equals its count.
        PT_TOTAL_NUM = oldRows.Length
        LATESET_PT_TOTAL_NUM = newRows.Length
        ' The previous table keeps two stage columns (fields 2 to 3) and the latest keeps six
        ' (fields 2 to 7). For example, the row "1,AB12,a,b,c,d,e,f" gives serial AB12 and stages
        ' a to f for models 0 to 5.
        ReadTable(oldRows, 2, _previousSerialNumbers, _previousStages)
        ReadTable(newRows, 6, _latestSerialNumbers, _latestStages)
    End Sub

    ''' <summary>Fills serials(i) and stages(model, i) from table row i, counted from 1.</summary>
    Private Shared Sub ReadTable(rows As String()(), models As Integer, ByRef serials As String(), ByRef stages As String(,))
        ' The upper bound is rows.Length, so slots 1 to Length are filled and slot 0 stays
        ' Nothing. With zero rows, each array has only that one empty slot. ReDim without Preserve
        ' discards whatever the ByRef arrays held before.
        ReDim serials(rows.Length), stages(models - 1, rows.Length)
        For i = 1 To rows.Length
            ' Subtracting 1 maps the 1-based slot to the 0-based row. Field 1 is the serial; field
            ' 0, the table tag, is not stored.
            serials(i) = rows(i - 1)(1)
            For model = 0 To models - 1
                ' The offset of 2 skips the tag and serial fields. A row with fewer than models +
                ' 2 fields throws IndexOutOfRangeException here.
                stages(model, i) = rows(i - 1)(model + 2)
            Next
        Next
    End Sub

    Private Sub InitializeComponent()
        _componentContainer = New System.ComponentModel.Container()
        ComboBox_Model = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Bounds = New Rectangle(10, 10, 200, 24)}
        ComboBox_Model.Items.AddRange({"SW3", "PD150x", "PD150x-30", "BD150x-02(D65)", "BD150x-02(D75)", "BD150x-05(D75)", "PD150x-02", "PD150x-05"})
        BT_Enter = New Button With {.Text = "Enter", .Bounds = New Rectangle(220, 10, 80, 24)}
        LB_Model_Show = New Label With {.Bounds = New Rectangle(310, 14, 200, 20)}
        TB_InstrumentInfo = New Label With {.Text = "Click the LED button to start", .Visible = False, .Bounds = New Rectangle(520, 14, 270, 20)}
        ComboBox_PortName = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Bounds = New Rectangle(10, 44, 120, 24)}
        BAUDRATE_select = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Bounds = New Rectangle(140, 44, 90, 24)}
        FILTER_select = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Bounds = New Rectangle(240, 44, 90, 24)}
        Bt_Find_COM = New Button With {.Text = "Find COM", .Bounds = New Rectangle(340, 44, 80, 24)}
        LED_PictureBox_OFF = New PictureBox With {.Image = My.Resources.ResourceManager.GetObject("Green_Round_Empty"), .Bounds = New Rectangle(430, 44, 24, 24)}
        Bt_COM_OPEN = New Button With {.Text = "LED", .Bounds = New Rectangle(460, 44, 60, 24)}
        Bt_COM_CLOSE = New Button With {.Text = "Close", .Bounds = New Rectangle(530, 44, 60, 24)}
        Bt_PowerOn = New Button With {.Text = "Power On", .Enabled = False, .Bounds = New Rectangle(600, 44, 90, 24)}
        Bt_PowerOff = New Button With {.Text = "Power Off", .Enabled = False, .Bounds = New Rectangle(700, 44, 90, 24)}
        BT_TIME_DEC_FAST = New Button With {.Text = "<<", .Bounds = New Rectangle(10, 78, 40, 24)}
        BT_TIME_DEC = New Button With {.Text = "<", .Bounds = New Rectangle(55, 78, 40, 24)}
        TB_TIME_MARK = New Label With {.Text = "0", .TextAlign = ContentAlignment.MiddleCenter, .Bounds = New Rectangle(100, 78, 50, 24)}
        BT_TIME_INC = New Button With {.Text = ">", .Bounds = New Rectangle(155, 78, 40, 24)}
        BT_TIME_INC_FAST = New Button With {.Text = ">>", .Bounds = New Rectangle(200, 78, 40, 24)}
        CheckBox_FILE_SAVE = New CheckBox With {.Text = "File Save", .Bounds = New Rectangle(260, 78, 90, 24)}
        TL_STATS = New Label With {.Bounds = New Rectangle(360, 82, 430, 20)}
        ListView_Module = New ListView With {.View = View.Details, .OwnerDraw = True, .FullRowSelect = True, .Bounds = New Rectangle(10, 110, 380, 400)}
        ListView_Module.Columns.Add("No.", 90)
        ListView_Module.Columns.Add("Serial Number", 150)
        ListView_Module.Columns.Add("Stage", 120)
        Chart1 = New DataVisualization.Charting.Chart With {.BackColor = Color.White, .Bounds = New Rectangle(400, 110, 390, 300)}
        Chart1.ChartAreas.Add(New DataVisualization.Charting.ChartArea())
        Chart1.Series.Add(New DataVisualization.Charting.Series())
        PIC_MAIN = New PictureBox With {.Bounds = New Rectangle(400, 420, 160, 90)}
        SerialPort1 = New IO.Ports.SerialPort(_componentContainer)
        TMR_Get_RGB_Intensity = New Timer(_componentContainer)
        Timer_Chart = New Timer(_componentContainer)
        Controls.AddRange({ComboBox_Model, BT_Enter, LB_Model_Show, TB_InstrumentInfo, ComboBox_PortName, BAUDRATE_select, FILTER_select, Bt_Find_COM, LED_PictureBox_OFF, Bt_COM_OPEN, Bt_COM_CLOSE, Bt_PowerOn, Bt_PowerOff,
                           BT_TIME_DEC_FAST, BT_TIME_DEC, TB_TIME_MARK, BT_TIME_INC, BT_TIME_INC_FAST, CheckBox_FILE_SAVE, TL_STATS, ListView_Module, Chart1, PIC_MAIN})
        ClientSize = New Size(800, 520)
        Text = "WCM Utility"
    End Sub
End Class
