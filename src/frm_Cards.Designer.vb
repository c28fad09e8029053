Partial Class frm_Cards
	Inherits System.Windows.Forms.Form


	'Erforderlich für den Windows Form-Designer

	Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
        MyBase.Dispose(disposing)
    End Sub
	Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
	Friend WithEvents pnlCards As System.Windows.Forms.Panel
	Friend WithEvents dtvCards As Resco.Controls.DetailView
	Friend WithEvents lblCardsCaption As System.Windows.Forms.Label

  Private Sub InitializeComponent()
    Dim dtvtxtName As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
    Dim dtvlnkIcon As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
    Dim dtvcbxFields As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
    Dim Item1 As Resco.Controls.Item = New Resco.Controls.Item
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Cards))
    Me.mnuMain = New System.Windows.Forms.MainMenu
    Me.tbarMain = New System.Windows.Forms.ToolBar
    Me.pnlCards = New System.Windows.Forms.Panel
    Me.dtvCards = New Resco.Controls.DetailView
    Me.pnlCaption = New System.Windows.Forms.Panel
    Me.lblCardsCaption = New System.Windows.Forms.Label
    Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
    Me.pnlCards.BackColor = System.Drawing.Color.Transparent
    Me.pnlCards.Controls.Add(Me.dtvCards)
    Me.pnlCards.Controls.Add(Me.pnlCaption)
    Me.pnlCards.Size = New System.Drawing.Size(240, 270)
    Me.dtvCards.ForeColor = System.Drawing.SystemColors.ControlText
    dtvtxtName.Label = "dtvtxtName"
    dtvtxtName.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
    dtvtxtName.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
    dtvtxtName.MaxLength = 256
    dtvtxtName.Name = "dtvtxtName"
    dtvtxtName.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
    dtvlnkIcon.Label = "dtvlnkIcon"
    dtvlnkIcon.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
    dtvlnkIcon.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
    dtvlnkIcon.Name = "dtvlnkIcon"
    dtvlnkIcon.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
    dtvcbxFields.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
    dtvcbxFields.Label = "dtvcbxFields"
    dtvcbxFields.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
    dtvcbxFields.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
    dtvcbxFields.Name = "dtvcbxFields"
    dtvcbxFields.SelectedIndex = 0
    dtvcbxFields.StringData = New String() {"2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"}
    dtvcbxFields.Text = "2"
    dtvcbxFields.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    dtvcbxFields.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
    Item1.Height = 8
    Item1.ItemBorder = Resco.Controls.ItemBorder.None
    Me.dtvCards.Items.Add(dtvtxtName)
    Me.dtvCards.Items.Add(dtvlnkIcon)
    Me.dtvCards.Items.Add(dtvcbxFields)
    Me.dtvCards.Items.Add(Item1)
    Me.dtvCards.LabelWidth = 82
    Me.dtvCards.Location = New System.Drawing.Point(0, 36)
    Me.dtvCards.SeparatorWidth = 6
    Me.dtvCards.Size = New System.Drawing.Size(240, 152)
    Me.pnlCaption.Controls.Add(Me.lblCardsCaption)
    Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
    Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
    Me.lblCardsCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
    Me.lblCardsCaption.Location = New System.Drawing.Point(2, 8)
    Me.lblCardsCaption.Size = New System.Drawing.Size(236, 20)
    Me.lblCardsCaption.Text = "lblCardsCaption"
    Me.lblCardsCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.ClientSize = New System.Drawing.Size(490, 433)
    Me.Controls.Add(Me.pnlCards)
    Me.Controls.Add(Me.tbarMain)
    Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Menu = Me.mnuMain
    Me.Text = "myCodes Pro"

  End Sub

End Class
