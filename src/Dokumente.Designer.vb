<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dokumente
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dokumente))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.TSBtnNew = New System.Windows.Forms.ToolStripButton
        Me.TSBtnEdit = New System.Windows.Forms.ToolStripButton
        Me.TSBtnDelete = New System.Windows.Forms.ToolStripButton
        Me.TSBtnShow = New System.Windows.Forms.ToolStripButton
        Me.ImageListeDocIcon = New System.Windows.Forms.ImageList(Me.components)
        Me.C1Dokumente = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NeuesDokumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DokumentInformationenBearbeitenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DokumentLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DokumentanzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1.SuspendLayout()
        CType(Me.C1Dokumente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AllowDrop = True
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBtnNew, Me.TSBtnEdit, Me.TSBtnDelete, Me.TSBtnShow})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(625, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSBtnNew
        '
        Me.TSBtnNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBtnNew.Image = CType(resources.GetObject("TSBtnNew.Image"), System.Drawing.Image)
        Me.TSBtnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBtnNew.Name = "TSBtnNew"
        Me.TSBtnNew.Size = New System.Drawing.Size(23, 22)
        Me.TSBtnNew.Text = "Neues Dokument"
        '
        'TSBtnEdit
        '
        Me.TSBtnEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBtnEdit.Image = CType(resources.GetObject("TSBtnEdit.Image"), System.Drawing.Image)
        Me.TSBtnEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBtnEdit.Name = "TSBtnEdit"
        Me.TSBtnEdit.Size = New System.Drawing.Size(23, 22)
        Me.TSBtnEdit.Text = "Dokumentinformationen bearbeiten"
        '
        'TSBtnDelete
        '
        Me.TSBtnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBtnDelete.Image = CType(resources.GetObject("TSBtnDelete.Image"), System.Drawing.Image)
        Me.TSBtnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBtnDelete.Name = "TSBtnDelete"
        Me.TSBtnDelete.Size = New System.Drawing.Size(23, 22)
        Me.TSBtnDelete.Text = "Dokument löschen"
        '
        'TSBtnShow
        '
        Me.TSBtnShow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBtnShow.Image = CType(resources.GetObject("TSBtnShow.Image"), System.Drawing.Image)
        Me.TSBtnShow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBtnShow.Name = "TSBtnShow"
        Me.TSBtnShow.Size = New System.Drawing.Size(23, 22)
        Me.TSBtnShow.Text = "Dokument anzeigen"
        '
        'ImageListeDocIcon
        '
        Me.ImageListeDocIcon.ImageStream = CType(resources.GetObject("ImageListeDocIcon.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListeDocIcon.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListeDocIcon.Images.SetKeyName(0, "PDF.ico")
        Me.ImageListeDocIcon.Images.SetKeyName(1, "Microsoft-Office-Word-icon.png")
        Me.ImageListeDocIcon.Images.SetKeyName(2, "Microsoft-Office-Excel-icon.png")
        Me.ImageListeDocIcon.Images.SetKeyName(3, "MS-Office-2003-PowerPoint-icon.png")
        Me.ImageListeDocIcon.Images.SetKeyName(4, "Network-icon.png")
        Me.ImageListeDocIcon.Images.SetKeyName(5, "Mail.ico")
        Me.ImageListeDocIcon.Images.SetKeyName(6, "Document-Blank-icon.png")
        Me.ImageListeDocIcon.Images.SetKeyName(7, "photos-icon.png")
        '
        'C1Dokumente
        '
        Me.C1Dokumente.AllowDrop = True
        Me.C1Dokumente.AlternatingRows = True
        Me.C1Dokumente.ContextMenuStrip = Me.ContextMenuStrip1
        Me.C1Dokumente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Dokumente.FetchRowStyles = True
        Me.C1Dokumente.FilterBar = True
        Me.C1Dokumente.GroupByCaption = "Drag a column header here to group by that column"
        Me.C1Dokumente.Images.Add(CType(resources.GetObject("C1Dokumente.Images"), System.Drawing.Image))
        Me.C1Dokumente.Location = New System.Drawing.Point(0, 25)
        Me.C1Dokumente.Name = "C1Dokumente"
        Me.C1Dokumente.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.C1Dokumente.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.C1Dokumente.PreviewInfo.ZoomFactor = 75
        Me.C1Dokumente.PrintInfo.PageSettings = CType(resources.GetObject("C1Dokumente.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.C1Dokumente.Size = New System.Drawing.Size(625, 294)
        Me.C1Dokumente.TabAction = C1.Win.C1TrueDBGrid.TabActionEnum.ColumnNavigation
        Me.C1Dokumente.TabIndex = 9
        Me.C1Dokumente.Text = "C1TrueDBGrid1"
        Me.C1Dokumente.PropBag = resources.GetString("C1Dokumente.PropBag")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuesDokumentToolStripMenuItem, Me.DokumentInformationenBearbeitenToolStripMenuItem, Me.DokumentLöschenToolStripMenuItem, Me.DokumentanzeigenToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(271, 92)
        '
        'NeuesDokumentToolStripMenuItem
        '
        Me.NeuesDokumentToolStripMenuItem.Image = CType(resources.GetObject("NeuesDokumentToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NeuesDokumentToolStripMenuItem.Name = "NeuesDokumentToolStripMenuItem"
        Me.NeuesDokumentToolStripMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.NeuesDokumentToolStripMenuItem.Text = "&Neues Dokument"
        '
        'DokumentInformationenBearbeitenToolStripMenuItem
        '
        Me.DokumentInformationenBearbeitenToolStripMenuItem.Image = CType(resources.GetObject("DokumentInformationenBearbeitenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DokumentInformationenBearbeitenToolStripMenuItem.Name = "DokumentInformationenBearbeitenToolStripMenuItem"
        Me.DokumentInformationenBearbeitenToolStripMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.DokumentInformationenBearbeitenToolStripMenuItem.Text = "Dokument-Informationen bearbeiten"
        '
        'DokumentLöschenToolStripMenuItem
        '
        Me.DokumentLöschenToolStripMenuItem.Image = CType(resources.GetObject("DokumentLöschenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DokumentLöschenToolStripMenuItem.Name = "DokumentLöschenToolStripMenuItem"
        Me.DokumentLöschenToolStripMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.DokumentLöschenToolStripMenuItem.Text = "Dokument löschen"
        '
        'DokumentanzeigenToolStripMenuItem
        '
        Me.DokumentanzeigenToolStripMenuItem.Image = CType(resources.GetObject("DokumentanzeigenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DokumentanzeigenToolStripMenuItem.Name = "DokumentanzeigenToolStripMenuItem"
        Me.DokumentanzeigenToolStripMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.DokumentanzeigenToolStripMenuItem.Text = "Dokument &anzeigen"
        '
        'Dokumente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.C1Dokumente)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "Dokumente"
        Me.Size = New System.Drawing.Size(625, 319)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.C1Dokumente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBtnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBtnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListeDocIcon As System.Windows.Forms.ImageList
    Friend WithEvents C1Dokumente As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TSBtnEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBtnShow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NeuesDokumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DokumentInformationenBearbeitenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DokumentLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DokumentanzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
