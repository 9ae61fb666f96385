' Windows' SetWindowPos can't be had here: the z-order is set through Mono's Windows Forms.
Module basWinAPI

    ' Mono's SendToBack does not lower a top-level window; its own XplatUI.SetZOrder does.
    Private ReadOnly mSetZOrder As Reflection.MethodInfo = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")?.GetMethod("SetZOrder", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)

    ' The window to the bottom of the z-order; it is activated too unless bolNoActivate.
    Public Sub pSetWindowPos2Low(ByVal hWnd As IntPtr, ByVal bolNoActivate As Boolean)
        Dim frm As Form = TryCast(Control.FromHandle(hWnd), Form)
        If frm Is Nothing Then Exit Sub
        If mSetZOrder Is Nothing Then frm.SendToBack() Else mSetZOrder.Invoke(Nothing, {hWnd, IntPtr.Zero, False, True})
        If Not bolNoActivate Then frm.Activate()
    End Sub

    ' The window to the top, with the focus.
    Public Sub pSetWindowPos2TopFocus(ByVal hWnd As IntPtr)
        Dim frm As Form = TryCast(Control.FromHandle(hWnd), Form)
        If frm Is Nothing Then Exit Sub
        frm.BringToFront()
        frm.Activate()
    End Sub

End Module
