Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Stand-in for Visual Basic's MsgBox (Microsoft.VisualBasic.Interaction.MsgBox) as the toolbar's
''' handlers call it. On Windows a message box gives activation back to the window it was called from
''' before it returns, and the handlers read Form.ActiveForm right after it. Under Mono activation
''' comes back only later, through the window manager's events, so Form.ActiveForm is still the
''' closing box, or Nothing. This module of namespace zalvitor is found before the project-level
''' import: it shows the real MsgBox, then activates the calling form again and processes events, for
''' at most two seconds, until Form.ActiveForm is that form.
''' </summary>
Module messagebox

    Public Function MsgBox(ByVal Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As Object = Nothing) As MsgBoxResult
        ' A call from another thread (loginMe's) leaves activation alone.
        Dim caller As Form = Form.ActiveForm
        If caller IsNot Nothing AndAlso caller.InvokeRequired Then caller = Nothing
        Dim result As MsgBoxResult = Interaction.MsgBox(Prompt, Buttons, Title)
        If caller IsNot Nothing Then
            caller.Activate()
            Dim deadline As Date = Date.Now.AddSeconds(2)
            While Form.ActiveForm IsNot caller AndAlso Date.Now < deadline
                Application.DoEvents()
                Thread.Sleep(10)
            End While
        End If
        Return result
    End Function

End Module
