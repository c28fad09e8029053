Partial Class frm_Signature
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlSignature As System.Windows.Forms.Panel
    Friend WithEvents pbxSignature As System.Windows.Forms.PictureBox
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblSignatureCaption As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The picture box below the caption is the drawing area.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlSignature = New System.Windows.Forms.Panel
        Me.pbxSignature = New System.Windows.Forms.PictureBox
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblSignatureCaption = New System.Windows.Forms.Label
        Me.pnlSignature.BackColor = System.Drawing.Color.Transparent
        Me.pnlSignature.Controls.Add(Me.pbxSignature)
        Me.pnlSignature.Controls.Add(Me.pnlCaption)
        Me.pnlSignature.Size = New System.Drawing.Size(240, 270)
        Me.pbxSignature.BackColor = System.Drawing.Color.White
        Me.pbxSignature.Location = New System.Drawing.Point(2, 36)
        Me.pbxSignature.Size = New System.Drawing.Size(236, 232)
        Me.pnlCaption.Controls.Add(Me.lblSignatureCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblSignatureCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSignatureCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblSignatureCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblSignatureCaption.Text = "lblSignatureCaption"
        Me.lblSignatureCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlSignature)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

#End Region

End Class
