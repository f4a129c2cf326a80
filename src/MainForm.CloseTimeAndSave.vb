' Handles closing the serial terminal, shutting down the form, adjusting a time mark and naming a
' save file. The close button shuts the port, re-enables the port, baud-rate and filter selectors,
' restores the main picture and status text, and stops two timers. On form shutdown, the log
' writer is closed if logging is active, the recording thread is aborted and the port is closed.
' Four buttons step `_counterValue` up or down by a small or large increment, clamped to separate
' limits, and show it in `TB_TIME_MARK`. Checking the save box builds a timestamped file name.
Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Threading
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub OnCloseClicked(sender As Object, e As EventArgs) Handles Bt_COM_CLOSE.Click
        If (serialPort1.IsOpen) Then
            serialPort1.Close()
        End If
        ' This is a separate check rather than an Else, so the controls are restored whenever the
        ' port reports closed, including when it was already closed before the click.
        If (Not serialPort1.IsOpen) Then
            ComboBox_PortName.Enabled = True
            BAUDRATE_select.Enabled = True
            FILTER_select.Enabled = True
            ' The old image is disposed before it is replaced, because `Image.FromFile` holds
            ' resources and the file for the image's lifetime.
            Me.PIC_MAIN.Image?.Dispose()
            Me.PIC_MAIN.Image = Image.FromFile(My.Resources.PATHPIC & My.Resources.BMP_LORMENEX_SH_MAINSCREEN)
            Me.TL_STATS.Text = My.Resources.STRING_CLOSE_TERMINAL

            TMR_Get_RGB_Intensity.Stop()
            Timer_Chart.Stop()

        End If
    End Sub


    Private Sub HandleFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The writer is closed only while logging, and any exception from `Close` is swallowed so
        ' the form can still shut down.
        If (_isLogging) Then
            Try
                ' Close the stream writer instance.
                _fileWriter.Close()
            Catch ex As Exception
            End Try
        End If
        ' The null-conditional call skips the abort when no recording thread was ever created.
        _recordThread?.Abort()
        serialPort1.Close()
    End Sub


    Private Sub IncrementCount(sender As Object, e As EventArgs) Handles BT_TIME_INC.Click
        _counterValue += INCREMENT_TIME_SEC
        ' The value is clamped after adding. For example, with a step of 5 and a limit of 60, 58
        ' becomes 63 and is then set to 60.
        If (_counterValue > MAX_TIME_VALUE) Then
            _counterValue = MAX_TIME_VALUE
        End If
        ' Assigning the number to `Text` relies on VB's implicit conversion to a string.
        TB_TIME_MARK.Text = _counterValue
    End Sub

    Private Sub IncrementCountFast(sender As Object, e As EventArgs) Handles BT_TIME_INC_FAST.Click
        _counterValue += INCREMENT_TIME_SEC_BIG
        ' The fast buttons clamp to their own `_BIG` limits, so their range can differ from the
        ' single-step buttons.
        If (_counterValue > MAX_TIME_VALUE_BIG) Then
            _counterValue = MAX_TIME_VALUE_BIG
        End If
        TB_TIME_MARK.Text = _counterValue
    End Sub

    Private Sub DecrementCount(sender As Object, e As EventArgs) Handles BT_TIME_DEC.Click
        _counterValue -= INCREMENT_TIME_SEC
        If (_counterValue < (MIN_TIME_VALUE)) Then
            _counterValue = (MIN_TIME_VALUE)
        End If
        TB_TIME_MARK.Text = _counterValue
    End Sub

    Private Sub DecrementCountFast(sender As Object, e As EventArgs) Handles BT_TIME_DEC_FAST.Click
        _counterValue -= INCREMENT_TIME_SEC_BIG
        If (_counterValue < (MIN_TIME_VALUE_BIG)) Then
            _counterValue = (MIN_TIME_VALUE_BIG)
        End If
        TB_TIME_MARK.Text = _counterValue
    End Sub

    Private Sub OnFileSaveChanged(sender As Object, e As EventArgs) Handles CheckBox_FILE_SAVE.CheckedChanged
        ' Unchecked and Indeterminate both fall through to set _pendingState.
        If (CheckBox_FILE_SAVE.CheckState = CheckState.Checked) Then
            ' The name joins the operator name, the date in the resource format, then the hour,
            ' minute and second, then the extension. The Return skips the `_pendingState`
            ' assignment.
            _fileName = _operatorName & Format(Date.Now, My.Resources.STRING_DATE) & Format(Date.Now.Hour, "") & Format(Date.Now.Minute, "") & Format(Date.Now.Second, "") & My.Resources.STRING_FILE_NAME_EXT
            Return
        End If
        _pendingState = MAX_TIME_VALUE_COUNT
    End Sub ' -- end of checkbox CheckedChanged

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Child components are released only on an explicit dispose, and the Finally block
            ' makes the base `Dispose` run even if this throws.
            If disposing AndAlso _componentContainer IsNot Nothing Then
                _componentContainer.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
