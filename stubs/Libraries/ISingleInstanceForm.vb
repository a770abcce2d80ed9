' Stand-in for the maker's library mMain.SingleInstance, which is not to be had: only the
' interface that FrmMain implements. Nothing in this program calls it.
Namespace mMain.SingleInstance

    Public Interface ISingleInstanceForm
        Event WndProc(ByVal m As Message, ByRef bCancel As Boolean)
        ReadOnly Property Handle As IntPtr
        Sub HandleCommand(ByVal strCmd As String)
    End Interface

End Namespace
