<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmdemo
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblAz = New System.Windows.Forms.Label
        Me.lblAdressId = New System.Windows.Forms.Label
        Me.lblAbi = New System.Windows.Forms.Label
        Me.lblAktenbezeichnung = New System.Windows.Forms.Label
        Me.lblVollername = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblBetreff = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Zubehör"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(12, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(325, 35)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Demoanwendung für die Konfiguration von Zusatzanwendungen für die valvavik-Kanzleisof" & _
            "tware"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Az:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 117)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "AdressId:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 155)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Abi:"
        '
        'lblAz
        '
        Me.lblAz.BackColor = System.Drawing.Color.White
        Me.lblAz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAz.Location = New System.Drawing.Point(99, 74)
        Me.lblAz.Name = "lblAz"
        Me.lblAz.Size = New System.Drawing.Size(78, 24)
        Me.lblAz.TabIndex = 5
        Me.lblAz.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAdressId
        '
        Me.lblAdressId.BackColor = System.Drawing.Color.White
        Me.lblAdressId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAdressId.Location = New System.Drawing.Point(99, 111)
        Me.lblAdressId.Name = "lblAdressId"
        Me.lblAdressId.Size = New System.Drawing.Size(78, 24)
        Me.lblAdressId.TabIndex = 6
        Me.lblAdressId.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAbi
        '
        Me.lblAbi.BackColor = System.Drawing.Color.White
        Me.lblAbi.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAbi.Location = New System.Drawing.Point(99, 154)
        Me.lblAbi.Name = "lblAbi"
        Me.lblAbi.Size = New System.Drawing.Size(78, 24)
        Me.lblAbi.TabIndex = 7
        Me.lblAbi.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAktenbezeichnung
        '
        Me.lblAktenbezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAktenbezeichnung.BackColor = System.Drawing.Color.White
        Me.lblAktenbezeichnung.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAktenbezeichnung.Location = New System.Drawing.Point(194, 74)
        Me.lblAktenbezeichnung.Name = "lblAktenbezeichnung"
        Me.lblAktenbezeichnung.Size = New System.Drawing.Size(143, 22)
        Me.lblAktenbezeichnung.TabIndex = 8
        Me.lblAktenbezeichnung.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVollername
        '
        Me.lblVollername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVollername.BackColor = System.Drawing.Color.White
        Me.lblVollername.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVollername.Location = New System.Drawing.Point(194, 111)
        Me.lblVollername.Name = "lblVollername"
        Me.lblVollername.Size = New System.Drawing.Size(143, 24)
        Me.lblVollername.TabIndex = 9
        Me.lblVollername.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(263, 191)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(74, 24)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'lblBetreff
        '
        Me.lblBetreff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBetreff.BackColor = System.Drawing.Color.White
        Me.lblBetreff.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBetreff.Location = New System.Drawing.Point(194, 155)
        Me.lblBetreff.Name = "lblBetreff"
        Me.lblBetreff.Size = New System.Drawing.Size(143, 24)
        Me.lblBetreff.TabIndex = 11
        Me.lblBetreff.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmdemo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 228)
        Me.Controls.Add(Me.lblBetreff)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblVollername)
        Me.Controls.Add(Me.lblAktenbezeichnung)
        Me.Controls.Add(Me.lblAbi)
        Me.Controls.Add(Me.lblAdressId)
        Me.Controls.Add(Me.lblAz)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmdemo"
        Me.Text = "Demoprojekt"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblAz As System.Windows.Forms.Label
    Friend WithEvents lblAdressId As System.Windows.Forms.Label
    Friend WithEvents lblAbi As System.Windows.Forms.Label
    Friend WithEvents lblAktenbezeichnung As System.Windows.Forms.Label
    Friend WithEvents lblVollername As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblBetreff As System.Windows.Forms.Label

End Class
