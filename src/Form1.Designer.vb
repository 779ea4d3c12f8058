<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
            If Disposing Then
                If Not (components Is Nothing) Then
                components.Dispose()
                End If
            End If
            MyBase.Dispose(Disposing)
        End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_ChangeColors = New System.Windows.Forms.Button()
        Me.btn_OpenThemeFolder = New System.Windows.Forms.Button()
        Me.btn_RestoreThemeTxt = New System.Windows.Forms.Button()
        Me.btn_OpenPlatformFolder = New System.Windows.Forms.Button()
        Me.btn_RestoreOriginalPlatformTxt = New System.Windows.Forms.Button()
        Me.btn_AddDisconnectArduHAL = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.LightYellow
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(8, 159)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(682, 158)
        Me.Label1.TabIndex = 150
        '
        'btn_ChangeColors
        '
        Me.btn_ChangeColors.BackColor = System.Drawing.Color.GreenYellow
        Me.btn_ChangeColors.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btn_ChangeColors.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.btn_ChangeColors.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.btn_ChangeColors.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_ChangeColors.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ChangeColors.Location = New System.Drawing.Point(334, 11)
        Me.btn_ChangeColors.Name = "btn_ChangeColors"
        Me.btn_ChangeColors.Size = New System.Drawing.Size(356, 64)
        Me.btn_ChangeColors.TabIndex = 151
        Me.btn_ChangeColors.Text = "Change the Arduino IDE colors" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to improve the readibility of me" & _
            "ssages" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(this could require the administrator privileges)"
        Me.btn_ChangeColors.UseVisualStyleBackColor = False
        '
        'btn_OpenThemeFolder
        '
        Me.btn_OpenThemeFolder.BackColor = System.Drawing.Color.LemonChiffon
        Me.btn_OpenThemeFolder.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btn_OpenThemeFolder.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.btn_OpenThemeFolder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btn_OpenThemeFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_OpenThemeFolder.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_OpenThemeFolder.Location = New System.Drawing.Point(10, 11)
        Me.btn_OpenThemeFolder.Name = "btn_OpenThemeFolder"
        Me.btn_OpenThemeFolder.Size = New System.Drawing.Size(154, 64)
        Me.btn_OpenThemeFolder.TabIndex = 153
        Me.btn_OpenThemeFolder.Text = "Open the ""theme.txt"" folder"
        Me.btn_OpenThemeFolder.UseVisualStyleBackColor = False
        '
        'btn_RestoreThemeTxt
        '
        Me.btn_RestoreThemeTxt.BackColor = System.Drawing.Color.LemonChiffon
        Me.btn_RestoreThemeTxt.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btn_RestoreThemeTxt.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.btn_RestoreThemeTxt.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btn_RestoreThemeTxt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_RestoreThemeTxt.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_RestoreThemeTxt.Location = New System.Drawing.Point(172, 11)
        Me.btn_RestoreThemeTxt.Name = "btn_RestoreThemeTxt"
        Me.btn_RestoreThemeTxt.Size = New System.Drawing.Size(154, 64)
        Me.btn_RestoreThemeTxt.TabIndex = 155
        Me.btn_RestoreThemeTxt.Text = "Restore the original" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """theme.txt"" file"
        Me.btn_RestoreThemeTxt.UseVisualStyleBackColor = False
        '
        'btn_OpenPlatformFolder
        '
        Me.btn_OpenPlatformFolder.BackColor = System.Drawing.Color.LemonChiffon
        Me.btn_OpenPlatformFolder.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btn_OpenPlatformFolder.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.btn_OpenPlatformFolder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btn_OpenPlatformFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_OpenPlatformFolder.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_OpenPlatformFolder.Location = New System.Drawing.Point(10, 83)
        Me.btn_OpenPlatformFolder.Name = "btn_OpenPlatformFolder"
        Me.btn_OpenPlatformFolder.Size = New System.Drawing.Size(154, 64)
        Me.btn_OpenPlatformFolder.TabIndex = 156
        Me.btn_OpenPlatformFolder.Text = "Open the ""platform.txt"" folder"
        Me.btn_OpenPlatformFolder.UseVisualStyleBackColor = False
        '
        'btn_RestoreOriginalPlatformTxt
        '
        Me.btn_RestoreOriginalPlatformTxt.BackColor = System.Drawing.Color.LemonChiffon
        Me.btn_RestoreOriginalPlatformTxt.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btn_RestoreOriginalPlatformTxt.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.btn_RestoreOriginalPlatformTxt.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btn_RestoreOriginalPlatformTxt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_RestoreOriginalPlatformTxt.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_RestoreOriginalPlatformTxt.Location = New System.Drawing.Point(172, 83)
        Me.btn_RestoreOriginalPlatformTxt.Name = "btn_RestoreOriginalPlatformTxt"
        Me.btn_RestoreOriginalPlatformTxt.Size = New System.Drawing.Size(154, 64)
        Me.btn_RestoreOriginalPlatformTxt.TabIndex = 157
        Me.btn_RestoreOriginalPlatformTxt.Text = "Restore the original" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """platform.txt"" file"
        Me.btn_RestoreOriginalPlatformTxt.UseVisualStyleBackColor = False
        '
        'btn_AddDisconnectArduHAL
        '
        Me.btn_AddDisconnectArduHAL.BackColor = System.Drawing.Color.GreenYellow
        Me.btn_AddDisconnectArduHAL.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btn_AddDisconnectArduHAL.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.btn_AddDisconnectArduHAL.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.btn_AddDisconnectArduHAL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_AddDisconnectArduHAL.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_AddDisconnectArduHAL.Location = New System.Drawing.Point(334, 83)
        Me.btn_AddDisconnectArduHAL.Name = "btn_AddDisconnectArduHAL"
        Me.btn_AddDisconnectArduHAL.Size = New System.Drawing.Size(356, 64)
        Me.btn_AddDisconnectArduHAL.TabIndex = 158
        Me.btn_AddDisconnectArduHAL.Text = "Add the ArduHAL disconnect" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to the Arduino build" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(this could require the administrator privileges)"
        Me.btn_AddDisconnectArduHAL.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(701, 327)
        Me.Controls.Add(Me.btn_AddDisconnectArduHAL)
        Me.Controls.Add(Me.btn_RestoreOriginalPlatformTxt)
        Me.Controls.Add(Me.btn_OpenPlatformFolder)
        Me.Controls.Add(Me.btn_RestoreThemeTxt)
        Me.Controls.Add(Me.btn_OpenThemeFolder)
        Me.Controls.Add(Me.btn_ChangeColors)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(17, 22)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Opacity = 0R
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Pribevel ArduHelper"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btn_ChangeColors As System.Windows.Forms.Button
    Friend WithEvents btn_OpenThemeFolder As System.Windows.Forms.Button
    Friend WithEvents btn_RestoreThemeTxt As System.Windows.Forms.Button
    Friend WithEvents btn_OpenPlatformFolder As System.Windows.Forms.Button
    Friend WithEvents btn_RestoreOriginalPlatformTxt As System.Windows.Forms.Button
    Friend WithEvents btn_AddDisconnectArduHAL As System.Windows.Forms.Button

End Class
