Option Strict On
Option Explicit On 

Partial Class frm_DBAdd
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlDBAdd As System.Windows.Forms.Panel
    Friend WithEvents dtvDBAdd As Resco.Controls.DetailView

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblDBAddCaption As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim DetailViewItem1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim DetailViewItem2 As Resco.Controls.Item = New Resco.Controls.Item
        Dim DetailViewItem3 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_DBAdd))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlDBAdd = New System.Windows.Forms.Panel
        Me.dtvDBAdd = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblDBAddCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlDBAdd.BackColor = System.Drawing.Color.Transparent
        Me.pnlDBAdd.Controls.Add(Me.dtvDBAdd)
        Me.pnlDBAdd.Controls.Add(Me.pnlCaption)
        Me.pnlDBAdd.Size = New System.Drawing.Size(240, 270)
        Me.dtvDBAdd.ForeColor = System.Drawing.SystemColors.ControlText
        DetailViewItem1.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        DetailViewItem1.Label = "dtvcbxLocation"
        DetailViewItem1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        DetailViewItem1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        DetailViewItem1.Name = "dtvcbxLocation"
        DetailViewItem1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        DetailViewItem2.Height = 4
        DetailViewItem2.ItemBorder = Resco.Controls.ItemBorder.None
        DetailViewItem3.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        DetailViewItem3.Label = "dtvcbxFile"
        DetailViewItem3.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        DetailViewItem3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        DetailViewItem3.Name = "dtvcbxFile"
        DetailViewItem3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvDBAdd.Items.Add(DetailViewItem1)
        Me.dtvDBAdd.Items.Add(DetailViewItem2)
        Me.dtvDBAdd.Items.Add(DetailViewItem3)
        Me.dtvDBAdd.LabelWidth = 80
        Me.dtvDBAdd.Location = New System.Drawing.Point(0, 36)
        Me.dtvDBAdd.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblDBAddCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblDBAddCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDBAddCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblDBAddCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblDBAddCaption.Text = "lblDBAddCaption"
        Me.lblDBAddCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlDBAdd)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
