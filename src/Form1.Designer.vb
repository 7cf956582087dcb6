<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MSIConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.MSIDisconnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.MSIHilfe = New System.Windows.Forms.ToolStripMenuItem()
        Me.MSIOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBPos = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBMin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CBAnim = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NUDScaleMax = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.L3 = New System.Windows.Forms.Label()
        Me.NUDScaleFactor = New System.Windows.Forms.NumericUpDown()
        Me.NUDAnzScale = New System.Windows.Forms.NumericUpDown()
        Me.Bneu = New System.Windows.Forms.Button()
        Me.L2 = New System.Windows.Forms.Label()
        Me.L1 = New System.Windows.Forms.Label()
        Me.NUDAnzahl = New System.Windows.Forms.NumericUpDown()
        Me.BStart = New System.Windows.Forms.Button()
        Me.NUDKreis = New System.Windows.Forms.NumericUpDown()
        Me.BLoesch = New System.Windows.Forms.Button()
        Me.BMarkieren = New System.Windows.Forms.Button()
        Me.BEinles = New System.Windows.Forms.Button()
        Me.LObjekt = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.NUDScaleMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDScaleFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDAnzScale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDAnzahl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDKreis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MSIConnect, Me.MSIDisconnect, Me.MSIHilfe, Me.MSIOption})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.ShowItemToolTips = True
        Me.MenuStrip1.Size = New System.Drawing.Size(395, 24)
        Me.MenuStrip1.TabIndex = 63
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MSIConnect
        '
        Me.MSIConnect.Image = My.Resources.Resources.connect
        Me.MSIConnect.Name = "MSIConnect"
        Me.MSIConnect.Size = New System.Drawing.Size(28, 20)
        Me.MSIConnect.ToolTipText = "Schnittstelle Verbindung aufbauen"
        '
        'MSIDisconnect
        '
        Me.MSIDisconnect.Image = My.Resources.Resources.disconnect
        Me.MSIDisconnect.Name = "MSIDisconnect"
        Me.MSIDisconnect.Size = New System.Drawing.Size(28, 20)
        Me.MSIDisconnect.ToolTipText = "Schnittstelle Verbindung trennen"
        '
        'MSIHilfe
        '
        Me.MSIHilfe.Name = "MSIHilfe"
        Me.MSIHilfe.Size = New System.Drawing.Size(44, 20)
        Me.MSIHilfe.Text = "Hilfe"
        Me.MSIHilfe.ToolTipText = "Hilfe anzeigen"
        '
        'MSIOption
        '
        Me.MSIOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CBConnect, Me.CBTop, Me.CBPos, Me.CBMin, Me.ToolStripSeparator1, Me.CBAnim})
        Me.MSIOption.Name = "MSIOption"
        Me.MSIOption.Size = New System.Drawing.Size(69, 20)
        Me.MSIOption.Text = "Optionen"
        Me.MSIOption.ToolTipText = "Einstellungen / Optionen"
        '
        'CBConnect
        '
        Me.CBConnect.Checked = True
        Me.CBConnect.CheckOnClick = True
        Me.CBConnect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBConnect.Name = "CBConnect"
        Me.CBConnect.Size = New System.Drawing.Size(291, 22)
        Me.CBConnect.Text = "Automatisch Verbinden"
        '
        'CBTop
        '
        Me.CBTop.Checked = True
        Me.CBTop.CheckOnClick = True
        Me.CBTop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBTop.Name = "CBTop"
        Me.CBTop.Size = New System.Drawing.Size(291, 22)
        Me.CBTop.Text = "Immer im Vordergrund"
        '
        'CBPos
        '
        Me.CBPos.Checked = True
        Me.CBPos.CheckOnClick = True
        Me.CBPos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBPos.Name = "CBPos"
        Me.CBPos.Size = New System.Drawing.Size(291, 22)
        Me.CBPos.Text = "Fensterposition merken"
        '
        'CBMin
        '
        Me.CBMin.CheckOnClick = True
        Me.CBMin.Name = "CBMin"
        Me.CBMin.Size = New System.Drawing.Size(291, 22)
        Me.CBMin.Text = "Minimiert starten"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(288, 6)
        '
        'CBAnim
        '
        Me.CBAnim.Checked = True
        Me.CBAnim.CheckOnClick = True
        Me.CBAnim.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CBAnim.Name = "CBAnim"
        Me.CBAnim.Size = New System.Drawing.Size(291, 22)
        Me.CBAnim.Text = "MBS Animation: Einstellung nicht ändern"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(260, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 13)
        Me.Label2.TabIndex = 87
        Me.Label2.Text = "Skalierungsfaktor % (max)"
        '
        'NUDScaleMax
        '
        Me.NUDScaleMax.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NUDScaleMax.Location = New System.Drawing.Point(184, 111)
        Me.NUDScaleMax.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.NUDScaleMax.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NUDScaleMax.Name = "NUDScaleMax"
        Me.NUDScaleMax.Size = New System.Drawing.Size(70, 20)
        Me.NUDScaleMax.TabIndex = 86
        Me.NUDScaleMax.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(260, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 13)
        Me.Label1.TabIndex = 85
        Me.Label1.Text = "Skalierungsfaktor % (min)"
        '
        'L3
        '
        Me.L3.AutoSize = True
        Me.L3.Location = New System.Drawing.Point(260, 43)
        Me.L3.Name = "L3"
        Me.L3.Size = New System.Drawing.Size(84, 13)
        Me.L3.TabIndex = 84
        Me.L3.Text = "Anzahl skalieren"
        '
        'NUDScaleFactor
        '
        Me.NUDScaleFactor.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NUDScaleFactor.Location = New System.Drawing.Point(184, 75)
        Me.NUDScaleFactor.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.NUDScaleFactor.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NUDScaleFactor.Name = "NUDScaleFactor"
        Me.NUDScaleFactor.Size = New System.Drawing.Size(70, 20)
        Me.NUDScaleFactor.TabIndex = 83
        Me.NUDScaleFactor.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'NUDAnzScale
        '
        Me.NUDAnzScale.Location = New System.Drawing.Point(184, 39)
        Me.NUDAnzScale.Name = "NUDAnzScale"
        Me.NUDAnzScale.Size = New System.Drawing.Size(70, 20)
        Me.NUDAnzScale.TabIndex = 82
        '
        'Bneu
        '
        Me.Bneu.Enabled = False
        Me.Bneu.Location = New System.Drawing.Point(122, 157)
        Me.Bneu.Name = "Bneu"
        Me.Bneu.Size = New System.Drawing.Size(93, 23)
        Me.Bneu.TabIndex = 81
        Me.Bneu.Text = "Neu Verteilen"
        Me.Bneu.UseVisualStyleBackColor = True
        '
        'L2
        '
        Me.L2.AutoSize = True
        Me.L2.Location = New System.Drawing.Point(91, 79)
        Me.L2.Name = "L2"
        Me.L2.Size = New System.Drawing.Size(39, 13)
        Me.L2.TabIndex = 80
        Me.L2.Text = "Anzahl"
        '
        'L1
        '
        Me.L1.AutoSize = True
        Me.L1.Location = New System.Drawing.Point(91, 43)
        Me.L1.Name = "L1"
        Me.L1.Size = New System.Drawing.Size(56, 13)
        Me.L1.TabIndex = 79
        Me.L1.Text = "Setzradius"
        '
        'NUDAnzahl
        '
        Me.NUDAnzahl.Location = New System.Drawing.Point(13, 75)
        Me.NUDAnzahl.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NUDAnzahl.Name = "NUDAnzahl"
        Me.NUDAnzahl.Size = New System.Drawing.Size(71, 20)
        Me.NUDAnzahl.TabIndex = 78
        Me.NUDAnzahl.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'BStart
        '
        Me.BStart.Location = New System.Drawing.Point(12, 157)
        Me.BStart.Name = "BStart"
        Me.BStart.Size = New System.Drawing.Size(94, 23)
        Me.BStart.TabIndex = 77
        Me.BStart.Text = "Start"
        Me.BStart.UseVisualStyleBackColor = True
        '
        'NUDKreis
        '
        Me.NUDKreis.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NUDKreis.Location = New System.Drawing.Point(12, 39)
        Me.NUDKreis.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NUDKreis.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NUDKreis.Name = "NUDKreis"
        Me.NUDKreis.Size = New System.Drawing.Size(72, 20)
        Me.NUDKreis.TabIndex = 76
        Me.NUDKreis.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'BLoesch
        '
        Me.BLoesch.Enabled = False
        Me.BLoesch.Location = New System.Drawing.Point(232, 157)
        Me.BLoesch.Name = "BLoesch"
        Me.BLoesch.Size = New System.Drawing.Size(75, 23)
        Me.BLoesch.TabIndex = 89
        Me.BLoesch.Text = "Löschen"
        Me.BLoesch.UseVisualStyleBackColor = True
        '
        'BMarkieren
        '
        Me.BMarkieren.Location = New System.Drawing.Point(190, 209)
        Me.BMarkieren.Name = "BMarkieren"
        Me.BMarkieren.Size = New System.Drawing.Size(123, 23)
        Me.BMarkieren.TabIndex = 90
        Me.BMarkieren.Text = "Objekt markieren"
        Me.BMarkieren.UseVisualStyleBackColor = True
        '
        'BEinles
        '
        Me.BEinles.Location = New System.Drawing.Point(13, 209)
        Me.BEinles.Name = "BEinles"
        Me.BEinles.Size = New System.Drawing.Size(123, 23)
        Me.BEinles.TabIndex = 91
        Me.BEinles.Text = "Objekt einlesen"
        Me.BEinles.UseVisualStyleBackColor = True
        '
        'LObjekt
        '
        Me.LObjekt.AutoSize = True
        Me.LObjekt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LObjekt.Location = New System.Drawing.Point(7, 269)
        Me.LObjekt.Name = "LObjekt"
        Me.LObjekt.Size = New System.Drawing.Size(167, 15)
        Me.LObjekt.TabIndex = 92
        Me.LObjekt.Text = "===================="
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 314)
        Me.Controls.Add(Me.LObjekt)
        Me.Controls.Add(Me.BEinles)
        Me.Controls.Add(Me.BMarkieren)
        Me.Controls.Add(Me.BLoesch)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NUDScaleMax)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.L3)
        Me.Controls.Add(Me.NUDScaleFactor)
        Me.Controls.Add(Me.NUDAnzScale)
        Me.Controls.Add(Me.Bneu)
        Me.Controls.Add(Me.L2)
        Me.Controls.Add(Me.L1)
        Me.Controls.Add(Me.NUDAnzahl)
        Me.Controls.Add(Me.BStart)
        Me.Controls.Add(Me.NUDKreis)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "Form1"
        Me.Text = "Verteilen"
        Me.TopMost = True
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.NUDScaleMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDScaleFactor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDAnzScale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDAnzahl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDKreis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MSIConnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MSIDisconnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MSIHilfe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MSIOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CBConnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CBTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CBPos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CBMin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CBAnim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NUDScaleMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents L3 As System.Windows.Forms.Label
    Friend WithEvents NUDScaleFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents NUDAnzScale As System.Windows.Forms.NumericUpDown
    Friend WithEvents Bneu As System.Windows.Forms.Button
    Friend WithEvents L2 As System.Windows.Forms.Label
    Friend WithEvents L1 As System.Windows.Forms.Label
    Friend WithEvents NUDAnzahl As System.Windows.Forms.NumericUpDown
    Friend WithEvents BStart As System.Windows.Forms.Button
    Friend WithEvents NUDKreis As System.Windows.Forms.NumericUpDown
    Friend WithEvents BLoesch As System.Windows.Forms.Button
    Friend WithEvents BMarkieren As System.Windows.Forms.Button
    Friend WithEvents BEinles As System.Windows.Forms.Button
    Friend WithEvents LObjekt As System.Windows.Forms.Label

End Class
