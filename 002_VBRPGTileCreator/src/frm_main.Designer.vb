<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_main
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_main))
        Me.pic_preview = New System.Windows.Forms.PictureBox()
        Me.cmd_loadtileset = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dlg_opentileset = New System.Windows.Forms.OpenFileDialog()
        Me.cmd_gettranscolor = New System.Windows.Forms.Button()
        Me.cmd_save = New System.Windows.Forms.Button()
        Me.dlg_savetile = New System.Windows.Forms.SaveFileDialog()
        Me.chk_collision = New System.Windows.Forms.CheckBox()
        CType(Me.pic_preview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pic_preview
        '
        Me.pic_preview.Location = New System.Drawing.Point(6, 19)
        Me.pic_preview.Name = "pic_preview"
        Me.pic_preview.Size = New System.Drawing.Size(80, 80)
        Me.pic_preview.TabIndex = 0
        Me.pic_preview.TabStop = False
        '
        'cmd_loadtileset
        '
        Me.cmd_loadtileset.Location = New System.Drawing.Point(109, 12)
        Me.cmd_loadtileset.Name = "cmd_loadtileset"
        Me.cmd_loadtileset.Size = New System.Drawing.Size(85, 26)
        Me.cmd_loadtileset.TabIndex = 1
        Me.cmd_loadtileset.Text = "Tileset laden"
        Me.cmd_loadtileset.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.pic_preview)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(91, 104)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Vorschau:"
        '
        'dlg_opentileset
        '
        Me.dlg_opentileset.FileName = "Tileset.bmp"
        Me.dlg_opentileset.Filter = "Bitmaps|*.bmp"
        '
        'cmd_gettranscolor
        '
        Me.cmd_gettranscolor.Enabled = False
        Me.cmd_gettranscolor.Location = New System.Drawing.Point(109, 44)
        Me.cmd_gettranscolor.Name = "cmd_gettranscolor"
        Me.cmd_gettranscolor.Size = New System.Drawing.Size(85, 26)
        Me.cmd_gettranscolor.TabIndex = 3
        Me.cmd_gettranscolor.Text = "Transp.-Farbe"
        Me.cmd_gettranscolor.UseVisualStyleBackColor = True
        '
        'cmd_save
        '
        Me.cmd_save.Enabled = False
        Me.cmd_save.Location = New System.Drawing.Point(109, 76)
        Me.cmd_save.Name = "cmd_save"
        Me.cmd_save.Size = New System.Drawing.Size(85, 26)
        Me.cmd_save.TabIndex = 4
        Me.cmd_save.Text = "Tile speichern"
        Me.cmd_save.UseVisualStyleBackColor = True
        '
        'dlg_savetile
        '
        Me.dlg_savetile.FileName = "Tile"
        Me.dlg_savetile.Filter = "Tile|*.cfg"
        '
        'chk_collision
        '
        Me.chk_collision.AutoSize = True
        Me.chk_collision.Location = New System.Drawing.Point(124, 108)
        Me.chk_collision.Name = "chk_collision"
        Me.chk_collision.Size = New System.Drawing.Size(64, 17)
        Me.chk_collision.TabIndex = 5
        Me.chk_collision.Text = "Kollision"
        Me.chk_collision.UseVisualStyleBackColor = True
        '
        'frm_main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(200, 128)
        Me.Controls.Add(Me.chk_collision)
        Me.Controls.Add(Me.cmd_save)
        Me.Controls.Add(Me.cmd_gettranscolor)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmd_loadtileset)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_main"
        Me.Text = "Tile Creator"
        CType(Me.pic_preview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pic_preview As System.Windows.Forms.PictureBox
    Friend WithEvents cmd_loadtileset As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dlg_opentileset As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmd_gettranscolor As System.Windows.Forms.Button
    Friend WithEvents cmd_save As System.Windows.Forms.Button
    Friend WithEvents dlg_savetile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chk_collision As System.Windows.Forms.CheckBox

End Class
