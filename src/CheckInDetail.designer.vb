<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckInDetail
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CheckInDetail))
        Me.picCheckedIn = New DevExpress.XtraEditors.PictureEdit()
        Me.picCheckedBy = New DevExpress.XtraEditors.PictureEdit()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.btnDismiss = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lblWorkArea = New DevExpress.XtraEditors.LabelControl()
        Me.lblCheckedBy = New DevExpress.XtraEditors.LabelControl()
        Me.lblCheckedIn = New DevExpress.XtraEditors.LabelControl()
        CType(Me.picCheckedIn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCheckedBy.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picCheckedIn
        '
        Me.picCheckedIn.CausesValidation = False
        Me.picCheckedIn.Location = New System.Drawing.Point(5, 25)
        Me.picCheckedIn.Name = "picCheckedIn"
        Me.picCheckedIn.Properties.NullText = "No Photo"
        Me.picCheckedIn.Properties.ReadOnly = True
        Me.picCheckedIn.Properties.ShowMenu = False
        Me.picCheckedIn.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.picCheckedIn.Size = New System.Drawing.Size(84, 96)
        Me.picCheckedIn.TabIndex = 0
        '
        'picCheckedBy
        '
        Me.picCheckedBy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picCheckedBy.CausesValidation = False
        Me.picCheckedBy.Location = New System.Drawing.Point(209, 42)
        Me.picCheckedBy.Name = "picCheckedBy"
        Me.picCheckedBy.Properties.NullText = "No Photo"
        Me.picCheckedBy.Properties.ReadOnly = True
        Me.picCheckedBy.Properties.ShowMenu = False
        Me.picCheckedBy.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.picCheckedBy.Size = New System.Drawing.Size(84, 96)
        Me.picCheckedBy.TabIndex = 1
        '
        'GroupControl1
        '
        Me.GroupControl1.Appearance.BackColor = System.Drawing.SystemColors.Control
        Me.GroupControl1.Appearance.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.GroupControl1.Appearance.Options.UseBackColor = True
        Me.GroupControl1.Appearance.Options.UseBorderColor = True
        Me.GroupControl1.AppearanceCaption.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.GroupControl1.AppearanceCaption.Options.UseBackColor = True
        Me.GroupControl1.AppearanceCaption.Options.UseBorderColor = True
        Me.GroupControl1.CaptionLocation = DevExpress.Utils.Locations.Top
        Me.GroupControl1.Controls.Add(Me.btnDismiss)
        Me.GroupControl1.Controls.Add(Me.LabelControl1)
        Me.GroupControl1.Controls.Add(Me.lblWorkArea)
        Me.GroupControl1.Controls.Add(Me.lblCheckedBy)
        Me.GroupControl1.Controls.Add(Me.lblCheckedIn)
        Me.GroupControl1.Controls.Add(Me.picCheckedIn)
        Me.GroupControl1.Controls.Add(Me.picCheckedBy)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Office2003
        Me.GroupControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(298, 143)
        Me.GroupControl1.TabIndex = 2
        Me.GroupControl1.Text = "Checked In 5m ago"
        '
        'btnDismiss
        '
        Me.btnDismiss.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDismiss.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.btnDismiss.Appearance.BackColor2 = System.Drawing.Color.Transparent
        Me.btnDismiss.Appearance.BorderColor = System.Drawing.Color.Transparent
        Me.btnDismiss.Appearance.Options.UseBackColor = True
        Me.btnDismiss.Appearance.Options.UseBorderColor = True
        Me.btnDismiss.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.btnDismiss.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDismiss.ImageIndex = 0
        Me.btnDismiss.ImageList = Me.ImageCollection1
        Me.btnDismiss.ImageLocation = DevExpress.XtraEditors.ImageLocation.TopCenter
        Me.btnDismiss.Location = New System.Drawing.Point(277, 1)
        Me.btnDismiss.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDismiss.Name = "btnDismiss"
        Me.btnDismiss.Size = New System.Drawing.Size(18, 18)
        Me.btnDismiss.TabIndex = 6
        Me.btnDismiss.TabStop = False
        Me.btnDismiss.ToolTip = "Dismiss"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Close X Red 16 n p.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Close X Red 16 h p.png")
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelControl1.Appearance.Options.UseForeColor = True
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl1.Location = New System.Drawing.Point(130, 106)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(74, 13)
        Me.LabelControl1.TabIndex = 5
        Me.LabelControl1.Text = "Checked By:"
        '
        'lblWorkArea
        '
        Me.lblWorkArea.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWorkArea.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWorkArea.Appearance.Options.UseForeColor = True
        Me.lblWorkArea.Appearance.Options.UseTextOptions = True
        Me.lblWorkArea.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.lblWorkArea.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.lblWorkArea.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.lblWorkArea.AutoEllipsis = True
        Me.lblWorkArea.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblWorkArea.Location = New System.Drawing.Point(95, 40)
        Me.lblWorkArea.Name = "lblWorkArea"
        Me.lblWorkArea.Size = New System.Drawing.Size(109, 60)
        Me.lblWorkArea.TabIndex = 4
        Me.lblWorkArea.Text = "Workarea Name"
        '
        'lblCheckedBy
        '
        Me.lblCheckedBy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCheckedBy.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCheckedBy.Appearance.Options.UseForeColor = True
        Me.lblCheckedBy.Appearance.Options.UseTextOptions = True
        Me.lblCheckedBy.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblCheckedBy.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblCheckedBy.AutoEllipsis = True
        Me.lblCheckedBy.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblCheckedBy.Location = New System.Drawing.Point(5, 125)
        Me.lblCheckedBy.Name = "lblCheckedBy"
        Me.lblCheckedBy.Size = New System.Drawing.Size(199, 13)
        Me.lblCheckedBy.TabIndex = 3
        Me.lblCheckedBy.Text = "Checked In By Name"
        '
        'lblCheckedIn
        '
        Me.lblCheckedIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCheckedIn.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCheckedIn.Appearance.Options.UseForeColor = True
        Me.lblCheckedIn.AutoEllipsis = True
        Me.lblCheckedIn.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblCheckedIn.Location = New System.Drawing.Point(95, 25)
        Me.lblCheckedIn.Name = "lblCheckedIn"
        Me.lblCheckedIn.Size = New System.Drawing.Size(198, 13)
        Me.lblCheckedIn.TabIndex = 2
        Me.lblCheckedIn.Text = "Checked In Name"
        '
        'CheckInDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupControl1)
        Me.Name = "CheckInDetail"
        Me.Size = New System.Drawing.Size(298, 143)
        CType(Me.picCheckedIn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCheckedBy.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents picCheckedIn As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents picCheckedBy As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblCheckedBy As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCheckedIn As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblWorkArea As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnDismiss As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
End Class
