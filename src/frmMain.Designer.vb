<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnInstall = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpAdv = New System.Windows.Forms.GroupBox()
        Me.btnRemoveKarta = New System.Windows.Forms.Button()
        Me.chkAdvanced = New System.Windows.Forms.CheckBox()
        Me.imTYP = New System.Windows.Forms.ImageList(Me.components)
        Me.cbImgTyp = New TYP_Hantering.ComboIcon()
        Me.grpAdv.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnInstall
        '
        Me.btnInstall.Location = New System.Drawing.Point(6, 39)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(252, 25)
        Me.btnInstall.TabIndex = 1
        Me.btnInstall.Text = "Installera ovanstående vald TYP"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(125, 157)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Selnovik Minonix / PeldeRix"
        '
        'grpAdv
        '
        Me.grpAdv.Controls.Add(Me.btnRemoveKarta)
        Me.grpAdv.Enabled = False
        Me.grpAdv.Location = New System.Drawing.Point(6, 93)
        Me.grpAdv.Name = "grpAdv"
        Me.grpAdv.Size = New System.Drawing.Size(260, 55)
        Me.grpAdv.TabIndex = 6
        Me.grpAdv.TabStop = False
        Me.grpAdv.Text = "Avancerade funktioner"
        '
        'btnRemoveKarta
        '
        Me.btnRemoveKarta.Location = New System.Drawing.Point(2, 19)
        Me.btnRemoveKarta.Name = "btnRemoveKarta"
        Me.btnRemoveKarta.Size = New System.Drawing.Size(252, 25)
        Me.btnRemoveKarta.TabIndex = 5
        Me.btnRemoveKarta.Text = "Rensa 'Registry' från kartan (ej filer)"
        Me.btnRemoveKarta.UseVisualStyleBackColor = True
        '
        'chkAdvanced
        '
        Me.chkAdvanced.AutoSize = True
        Me.chkAdvanced.Location = New System.Drawing.Point(6, 70)
        Me.chkAdvanced.Name = "chkAdvanced"
        Me.chkAdvanced.Size = New System.Drawing.Size(175, 17)
        Me.chkAdvanced.TabIndex = 7
        Me.chkAdvanced.Text = "Aktivera avancerade funktioner"
        Me.chkAdvanced.UseVisualStyleBackColor = True
        '
        'imTYP
        '
        Me.imTYP.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imTYP.ImageSize = New System.Drawing.Size(32, 12)
        Me.imTYP.TransparentColor = System.Drawing.Color.Transparent
        '
        'cbImgTyp
        '
        Me.cbImgTyp.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbImgTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbImgTyp.FormattingEnabled = True
        Me.cbImgTyp.Location = New System.Drawing.Point(8, 12)
        Me.cbImgTyp.Name = "cbImgTyp"
        Me.cbImgTyp.Size = New System.Drawing.Size(248, 21)
        Me.cbImgTyp.Sorted = True
        Me.cbImgTyp.TabIndex = 8
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(272, 179)
        Me.Controls.Add(Me.cbImgTyp)
        Me.Controls.Add(Me.chkAdvanced)
        Me.Controls.Add(Me.grpAdv)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnInstall)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "TYP Hantering"
        Me.grpAdv.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnInstall As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents grpAdv As GroupBox
    Friend WithEvents btnRemoveKarta As Button
    Friend WithEvents chkAdvanced As CheckBox
    Friend WithEvents cbImgTyp As ComboIcon
    Friend WithEvents imTYP As ImageList
End Class
