Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigning a new object to a WithEvents field moves its Handles-clause handlers to that
    ''' object.
    ''' </summary>
    Friend WithEvents ComboBox_Model As ComboBox
    Friend WithEvents Panel_Model_Select As Panel
    Friend WithEvents BT_Enter As Button
    Friend WithEvents ListView_Module As ListView
    Friend WithEvents _Label_Amphere As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents _Label_RECORD As Label
    Friend WithEvents CheckBox_FILE_SAVE As CheckBox
    Friend WithEvents Bt_Find_COM As Button
    Friend WithEvents PictureBox_PORT_STATUS As PictureBox
    Friend WithEvents Bt_COM_CLOSE As Button
    Friend WithEvents Bt_COM_OPEN As Button
    Friend WithEvents ComboBox_COMLIST As ComboBox
    Private WithEvents Chart1 As DataVisualization.Charting.Chart
    Friend WithEvents Label19 As Label
    Friend WithEvents BT_TIME_INC As Button
    Friend WithEvents BT_TIME_DEC As Button
    Friend WithEvents _LB_TIME_INTERVAL As Label
    Friend WithEvents BT_TIME_DEC_FAST As Button
    Friend WithEvents BT_TIME_INC_FAST As Button
    ''' <summary>
    ''' SerialPort raises DataReceived on a worker thread, so any control update from its handlers
    ''' must be marshalled back through Invoke.
    ''' </summary>
    Friend WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents Timer_Timeout As Timer
    Friend WithEvents Timer_Chart As Timer
    Friend WithEvents PictureBox29 As PictureBox
    Friend WithEvents LogoBox As PictureBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents _Label_Selected_Model As Label

    ''' <summary>
    ''' Having no parameters, this can wrap a refresh routine passed to Control.Invoke or
    ''' BeginInvoke.
    ''' </summary>
    Public Delegate Sub RefreshCallback()

End Class
