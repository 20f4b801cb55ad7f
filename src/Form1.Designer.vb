<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Dim edge As Color = Color.Gray
        ' The frame: one-pixel edges (their sizes are set in Form1_Load), the title strip and the close box.
        Panel3 = New Panel With {.Dock = DockStyle.Top, .BackColor = edge}
        Panel4 = New Panel With {.Dock = DockStyle.Bottom, .BackColor = edge}
        Panel5 = New Panel With {.Dock = DockStyle.Left, .BackColor = edge}
        Panel6 = New Panel With {.Dock = DockStyle.Right, .BackColor = edge}
        dekorGrid = New PictureBox With {.Location = New Point(1, 1), .Size = New Size(638, 32), .BackColor = Color.SteelBlue}
        Panel2 = New Panel With {.Location = New Point(610, 6), .Size = New Size(22, 22), .BackColor = Color.IndianRed, .Cursor = Cursors.Hand}
        Button1 = New Button With {.Text = "Abbrechen", .Location = New Point(-200, -200)}
        Button2 = New Button With {.Text = "Weiter", .Location = New Point(545, 402), .Size = New Size(85, 26)}
        Label6 = New Label With {.Text = "Support", .Location = New Point(12, 408), .AutoSize = True, .ForeColor = Color.RoyalBlue, .Cursor = Cursors.Hand}

        ' Step0: welcome, with the privacy sentence that Next hides.
        Step0 = New Panel With {.Location = New Point(1, 33), .Size = New Size(638, 360)}
        OCx64_Logo = New PictureBox With {.Location = New Point(30, 30), .Size = New Size(120, 120), .BackColor = Color.SteelBlue}
        Label10 = New Label With {.Text = "Willkommen beim Setup von ""Operation Center"".", .Location = New Point(170, 60), .AutoSize = True, .Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)}
        Label11 = New Label With {.Text = "Wählen Sie ""Weiter"", um fortzufahren.", .Location = New Point(170, 95), .AutoSize = True}
        Label12 = New Label With {.Text = "Indem Sie auf ""Weiter"" klicken, stimmen Sie unserer", .Location = New Point(100, 330), .AutoSize = True}
        LinkLabel4 = New LinkLabel With {.Text = "Datenschutzerklärung", .Location = New Point(380, 330), .AutoSize = True}
        Label13 = New Label With {.Text = "zu.", .Location = New Point(500, 330), .AutoSize = True}
        Step0.Controls.AddRange(New Control() {OCx64_Logo, Label10, Label11, Label12, LinkLabel4, Label13})

        ' Step1: licence.
        Step1 = New Panel With {.Location = Step0.Location, .Size = Step0.Size, .Visible = False}
        Label2 = New Label With {.Text = "Lesen Sie die folgende Endbenutzer-Lizenzvereinbarung sorgfältig durch." & vbNewLine & "Ihre Zustimmung ist erforderlich, um die Installation fortzusetzen:", .Location = New Point(20, 12), .AutoSize = True}
        Panel1 = New Panel With {.Location = New Point(20, 50), .Size = New Size(598, 260), .BackColor = edge}
        RichTextBox1 = New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .BorderStyle = BorderStyle.None, .BackColor = Color.White}
        Panel1.Controls.Add(RichTextBox1)
        CheckBox1 = New CheckBox With {.Text = "Ich akzeptiere die Vereinbarung", .Location = New Point(230, 322), .AutoSize = True}
        Step1.Controls.AddRange(New Control() {Label2, Panel1, CheckBox1})

        ' Step2: install folder.
        Step2 = New Panel With {.Location = Step0.Location, .Size = Step0.Size, .Visible = False}
        Label9 = New Label With {.Location = New Point(20, 20), .AutoSize = True}
        TextBox1 = New TextBox With {.Location = New Point(20, 45), .Size = New Size(598, 20), .Visible = False}
        LinkLabel1 = New LinkLabel With {.Text = "Installationspfad ändern", .Location = New Point(20, 75), .AutoSize = True}
        LinkLabel2 = New LinkLabel With {.Text = "Standard wiederherstellen", .Location = New Point(480, 75), .AutoSize = True, .Enabled = False}
        Label15 = New Label With {.Text = "Sie können ""Operation Center"" auch portabel auf einem USB-Stick installieren." & vbNewLine & "In diesem Fall benötigen Sie einen Freischaltcode.", .Location = New Point(120, 150), .AutoSize = True}
        Step2.Controls.AddRange(New Control() {Label9, TextBox1, LinkLabel1, LinkLabel2, Label15})

        ' Step3: install and finish. Tafel describes the application while it installs.
        Step3 = New Panel With {.Location = Step0.Location, .Size = Step0.Size, .Visible = False}
        Label5 = New Label With {.Text = "Die Anwendung wird installiert – bitte haben Sie einen Augenblick Geduld.", .Location = New Point(20, 12), .AutoSize = True}
        ProgressBar1 = New ProgressBar With {.Location = New Point(20, 40), .Size = New Size(598, 18), .Maximum = 60}
        Tafel = New Panel With {.Location = New Point(20, 70), .Size = New Size(598, 148), .BackColor = Color.WhiteSmoke, .Visible = False}
        Label8 = New Label With {.Text = "Mit Operation Center verwalten Sie Ihre Dateien intuitiv und komfortabel." & vbNewLine & "Optimierter Programmcode und modernste Technologien" & vbNewLine & "sorgen für eine sehr hohe Geschwindigkeit bei Dateioperationen." & vbNewLine & vbNewLine & "Operation Center hat ZIP-Unterstützung an Bord. Sie können damit auch andere" & vbNewLine & "Archivformate entpacken, wenn bestimmte Packprogramme auf Ihrem PC installiert sind." & vbNewLine & vbNewLine & "Operation Center enthält Werkzeuge für verschiedene Zwecke, etwa einen Editor für" & vbNewLine & "Textdateien, Dokumente und Bilder, eine Fotoverwaltung, verschiedene Assistenten und" & vbNewLine & "Funktionen zur Wartung Ihres PCs.", .Location = New Point(10, 4), .AutoSize = True}
        Tafel.Controls.Add(Label8)
        Label4 = New Label With {.Text = "Erfahren Sie mehr über Operation Center:", .Location = New Point(20, 224), .AutoSize = True, .Visible = False}
        LinkLabel3 = New LinkLabel With {.Text = "Informationen anzeigen", .Location = New Point(20, 242), .Size = New Size(500, 16), .Visible = False}
        colorPanel = New Panel With {.Location = New Point(20, 224), .Size = New Size(598, 60), .Visible = False}
        Label14 = New Label With {.Text = "Welches Design möchten Sie verwenden?" & vbNewLine & "Unter ""Extras - Einstellungen - Look && Feel"" finden Sie weitere Designs.", .Location = New Point(0, 0), .AutoSize = True}
        PictureBox1 = New PictureBox With {.Location = New Point(0, 30), .Size = New Size(50, 28), .BackColor = Color.DimGray, .Visible = False, .Cursor = Cursors.Hand}
        PictureBox2 = New PictureBox With {.Location = New Point(60, 30), .Size = New Size(50, 28), .BackColor = Color.SteelBlue, .Visible = False, .Cursor = Cursors.Hand}
        PictureBox3 = New PictureBox With {.Location = New Point(120, 30), .Size = New Size(50, 28), .BackColor = Color.Gainsboro, .Visible = False, .Cursor = Cursors.Hand}
        colorPanel.Controls.AddRange(New Control() {Label14, PictureBox1, PictureBox2, PictureBox3})
        CheckBox2 = New CheckBox With {.Text = "Operation Center jetzt starten", .Location = New Point(240, 288), .AutoSize = True, .Checked = True, .Visible = False}
        ' Button2 moves Label16 down by LinkLabel3's bottom less PictureBox2's before showing it.
        Label16 = New Label With {.Text = "Hinweis: Sie können Operation Center über die gleichnamige Programmgruppe" & vbNewLine & "im Windows-Startmenü deinstallieren.", .Location = New Point(20, 112), .AutoSize = True, .Visible = False}
        Label7 = New Label With {.Text = "Operation Center wird sofort gestartet...", .Location = New Point(20, 345), .AutoSize = True, .Visible = False}
        Step3.Controls.AddRange(New Control() {Label5, ProgressBar1, Tafel, Label4, LinkLabel3, colorPanel, CheckBox2, Label16, Label7})

        ' Hidden helpers.
        lang = New Label With {.Text = "0", .Visible = False}
        dpiMeasure = New Panel With {.Size = New Size(100, 10), .Visible = False}
        dpiDekorMeasure = New PictureBox With {.Size = New Size(10, 33), .Visible = False}
        marginCalc = New Label With {.Size = New Size(1, 13), .Visible = False}
        LogoNoZoom = New PictureBox With {.Size = New Size(120, 120), .Visible = False}
        Timer1 = New Timer With {.Interval = 100}
        Timer2 = New Timer With {.Interval = 100}
        Timer3 = New Timer With {.Interval = 100}
        Timer4 = New Timer With {.Interval = 100}
        Timer5 = New Timer With {.Interval = 500}
        Timer6 = New Timer With {.Interval = 100}
        Timer7 = New Timer With {.Interval = 30}
        FolderBrowserDialog1 = New FolderBrowserDialog()

        Text = "Setup"
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(640, 440)
        BackColor = Color.White
        CancelButton = Button1
        Controls.AddRange(New Control() {Panel2, dekorGrid, Step0, Step1, Step2, Step3, Button1, Button2, Label6,
                                         lang, dpiMeasure, dpiDekorMeasure, marginCalc, LogoNoZoom, Panel3, Panel4, Panel5, Panel6})
        AddHandler Load, AddressOf Form1_Load
        AddHandler FormClosing, AddressOf Form1_FormClosing
    End Sub
End Class
