Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

<CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits Form

    Private Const ModeRecord As Integer = 1
    Private Const ModeMeasure As Integer = 2
    Private Const StepNone As Byte = 0
    Private Const StepFirst As Byte = 1
    Private Const StepSecond As Byte = 2
    Private Const StepThird As Byte = 3
    Dim _portStatusCode As Byte
    Dim _selectedChannel As Integer
    Dim _recordThread As Threading.Thread
    Dim _comPortName As String
    Dim _ampereValue As Decimal
    Dim _firstColumnValues As String()
    Dim _comPortNames As String()
    Dim _firstTable As String(,)
    Dim _recordTable As String(,)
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
    Friend WithEvents _label19 As Label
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
    Friend WithEvents _logoBox As PictureBox
    Friend WithEvents _detailLabel As Label
    Friend WithEvents _label3 As Label
    Friend WithEvents _label4 As Label
    Friend WithEvents _labelSelectedModel As Label
End Class
