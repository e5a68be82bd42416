''' <summary>
''' Calls into Windows' user32.
''' </summary>
Module NativeMethods
    Private Const EM_SETCUEBANNER As Integer = &H1501

    Private Declare Unicode Function SendMessage Lib "user32.dll" Alias "SendMessageW" _
        (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As String) As IntPtr

    ''' <summary>
    ''' Sets the grey hint that the text box shows while it is empty. Where there is no user32, as
    ''' under Mono, no hint shows and the caller goes on.
    ''' </summary>
    Public Sub SetCueText(ByVal control As TextBox, ByVal text As String)
        Try
            SendMessage(control.Handle, EM_SETCUEBANNER, IntPtr.Zero, text)
        Catch ex As DllNotFoundException
        Catch ex As EntryPointNotFoundException
        End Try
    End Sub
End Module
