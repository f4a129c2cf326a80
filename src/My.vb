Namespace My

    Partial Friend Class MyApplication
        ''' <summary>
        ''' Sets the window the application framework creates and shows at startup, so MainForm's
        ''' handlers begin running once it is shown.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.AmpereRecorder.MainForm()
        End Sub
    End Class

End Namespace

Namespace My.Resources

    ''' <summary>Strongly typed access to Resources.resx.</summary>
    Friend Module Resources
        ''' <summary>
        ''' Reads the resources embedded under the name AmpereRecorder.Resources in this assembly;
        ''' each property below asks it for one string by key.
        ''' </summary>
        Friend ReadOnly Property ResourceManager As New Global.System.Resources.ResourceManager("AmpereRecorder.Resources", GetType(Resources).Assembly)
        ''' <summary>
        ''' Each value is read once, when the module is first used, and GetString gives Nothing for
        ''' a key that is absent.
        ''' </summary>
        Friend ReadOnly Property PATHPIC As String = ResourceManager.GetString("PATHPIC")
        Friend ReadOnly Property BMP_LORMENEX_SH_MAINSCREEN As String = ResourceManager.GetString("BMP_LORMENEX_SH_MAINSCREEN")
        Friend ReadOnly Property STRING_CLOSE_TERMINAL As String = ResourceManager.GetString("STRING_CLOSE_TERMINAL")
        Friend ReadOnly Property STRING_DATE As String = ResourceManager.GetString("STRING_DATE")
        Friend ReadOnly Property STRING_FILE_NAME_EXT As String = ResourceManager.GetString("STRING_FILE_NAME_EXT")
    End Module

End Namespace
