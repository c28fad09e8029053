''' <summary>
''' Shows a form full screen: no border or caption, maximized over the whole screen.
''' </summary>
Public Class clsFullScreen

#Region "Vars"

    Private frmTarget As Form

#End Region

#Region "Methods"

    Public Sub New(ByVal Target As Form)
        frmTarget = Target
        frmTarget.FormBorderStyle = FormBorderStyle.None
        ' Without a window manager (X without one) Maximized alone leaves the size as it is.
        frmTarget.Bounds = Screen.PrimaryScreen.Bounds
        frmTarget.WindowState = FormWindowState.Maximized
    End Sub

#End Region

End Class
