' Declares the form's controls and components as WithEvents fields, so any method of this class
' marked Handles for one of them is attached to its events when the field is assigned and detached
' if it is reassigned. The fields cover a serial-port connection (port name, baud rate, find, open
' and close buttons), model selection, power buttons, a chart with time-mark step buttons, two
' timers and status labels. RefreshCallback is a delegate type for a method with no arguments and
' no result.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox_Model As ComboBox
    Friend WithEvents Panel_Model_Select As Panel
    Friend WithEvents BT_Enter As Button
    Friend WithEvents ListView_Module As ListView
    Friend WithEvents _Label_Amphere As Label
    Friend WithEvents TB_InstrumentInfo As Label
    Friend WithEvents _Label_RECORD As Label
    Friend WithEvents CheckBox_FILE_SAVE As CheckBox
    Friend WithEvents Bt_Find_COM As Button
    Friend WithEvents LED_PictureBox_OFF As PictureBox
    Friend WithEvents Bt_COM_CLOSE As Button
    Friend WithEvents Bt_COM_OPEN As Button
    Friend WithEvents ComboBox_PortName As ComboBox
    Private WithEvents Chart1 As DataVisualization.Charting.Chart
    Friend WithEvents Label19 As Label
    Friend WithEvents BT_TIME_INC As Button
    Friend WithEvents BT_TIME_DEC As Button
    Friend WithEvents TB_TIME_MARK As Label
    Friend WithEvents BT_TIME_DEC_FAST As Button
    Friend WithEvents BT_TIME_INC_FAST As Button
    Friend WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents TMR_Get_RGB_Intensity As Timer
    Friend WithEvents Timer_Chart As Timer
    Friend WithEvents PIC_MAIN As PictureBox
    Friend WithEvents LogoBox As PictureBox
    Friend WithEvents TL_STATS As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents LB_Model_Show As Label
    Friend WithEvents Bt_PowerOn As Button
    Friend WithEvents Bt_PowerOff As Button
    Friend WithEvents BAUDRATE_select As ComboBox
    Friend WithEvents FILTER_select As ComboBox

    Public Delegate Sub RefreshCallback()

End Class
