' Shows a help window with a topic list on the left and a read-only rich text view on the right,
' filled from markdown files embedded in the assembly. The constructor builds the controls first
' and then loads the texts into a case-insensitive dictionary keyed by topic name. Selecting the
' first topic raises SelectedIndexChanged, whose handler looks up the text and renders it.
' Rendering turns a small line-based subset of markdown into formatted runs, reusing cached fonts.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Krypton.Toolkit

Partial Public Class HelpForm
    Inherits KryptonForm
    Private ReadOnly _bannerPanel As New Panel()
    Private ReadOnly _lblTitle As New Label()
    Private ReadOnly _lblSubtitle As New Label()
    Private ReadOnly _contentLayout As New TableLayoutPanel()
    Private ReadOnly _leftPanel As New Panel()
    Private ReadOnly _rightPanel As New Panel()
    Private ReadOnly _lstTopics As New ListBox()
    Private ReadOnly _rtbContent As New RichTextBox()
    Private ReadOnly _btnClose As New KryptonButton()
    ''' <summary>
    ''' Keyed by the same strings that are shown in the list, so the selected item's text finds its
    ''' help text directly.
    ''' </summary>
    Private ReadOnly _helpTexts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' One font per size and style, shared by every rendered line and topic.
    ''' </summary>
    Private ReadOnly _lineFonts As New Dictionary(Of (Single, FontStyle), Font)()

    ''' <summary>
    ''' BuildUi must run before LoadHelpTexts. Setting SelectedIndex there fires the handler
    ''' attached in BuildContentArea, which renders into the already configured text box.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Text = "Linjevakt - Hjelp"
        StartPosition = FormStartPosition.CenterParent
        MinimumSize = New Size(1100, 780)
        Size = New Size(1200, 860)
        Padding = New Padding(16)
        PaletteMode = CType(14, PaletteMode)

        BuildUi()
        LoadHelpTexts()
    End Sub

    Private Sub BuildUi()
        Dim mainLayout As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 3
        }
        ' The banner row is fixed at 96 pixels and the button row at 62. The middle content row
        ' takes all remaining height as the form is resized.
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 96F))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 62F))
        Controls.Add(mainLayout)

        BuildBanner()
        BuildContentArea()
        BuildButtons()

        mainLayout.Controls.Add(_bannerPanel, 0, 0)
        mainLayout.Controls.Add(_contentLayout, 0, 1)
        mainLayout.Controls.Add(_btnClose, 0, 2)
    End Sub

    Private Sub BuildBanner()
        _bannerPanel.Dock = DockStyle.Fill
        _bannerPanel.Padding = New Padding(22, 18, 22, 16)
        _bannerPanel.BackColor = Color.FromArgb(1, 24, 45)
        _bannerPanel.Margin = New Padding(0, 0, 0, 14)

        _lblTitle.AutoSize = True
        _lblTitle.Text = "Hjelp"
        _lblTitle.Font = New Font("Segoe UI Semibold", 28F, FontStyle.Bold)
        _lblTitle.ForeColor = Color.White
        _lblTitle.Location = New Point(0, 0)

        _lblSubtitle.AutoSize = True
        _lblSubtitle.Text = "Hurtigguide og brukerveiledning for Linjevakt Client"
        _lblSubtitle.Font = New Font("Segoe UI", 10.5F, FontStyle.Regular)
        _lblSubtitle.ForeColor = Color.White
        _lblSubtitle.Location = New Point(2, 52)

        _bannerPanel.Controls.Add(_lblTitle)
        _bannerPanel.Controls.Add(_lblSubtitle)
    End Sub

    Private Sub BuildContentArea()
        _contentLayout.Dock = DockStyle.Fill
        _contentLayout.ColumnCount = 2
        _contentLayout.RowCount = 1
        _contentLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 260F))
        _contentLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        _contentLayout.Margin = New Padding(0, 0, 0, 14)

        _leftPanel.Dock = DockStyle.Fill
        _leftPanel.BackColor = Color.White
        _leftPanel.Padding = New Padding(14)
        _leftPanel.Margin = New Padding(0, 0, 14, 0)

        _rightPanel.Dock = DockStyle.Fill
        _rightPanel.BackColor = Color.White
        _rightPanel.Padding = New Padding(14)
        _rightPanel.Margin = New Padding(0)

        Dim lblTopics As New Label() With {
            .AutoSize = True,
            .Text = "Emner",
            .Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(36, 76, 140),
            .Location = New Point(0, 0)
        }

        ' The topic list and the text box are both docked to the bottom with a fixed 560-pixel
        ' height. This leaves the undocked heading label at the top of each panel.
        _lstTopics.Dock = DockStyle.Bottom
        _lstTopics.Height = 560
        _lstTopics.Font = New Font("Segoe UI", 10.5F, FontStyle.Regular)
        _lstTopics.BorderStyle = BorderStyle.FixedSingle
        AddHandler _lstTopics.SelectedIndexChanged, AddressOf lstTopics_SelectedIndexChanged

        _leftPanel.Controls.Add(_lstTopics)
        _leftPanel.Controls.Add(lblTopics)

        Dim lblContent As New Label() With {
            .AutoSize = True,
            .Text = "Innhold",
            .Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(36, 76, 140),
            .Location = New Point(0, 0)
        }

        _rtbContent.Dock = DockStyle.Bottom
        _rtbContent.Height = 560
        _rtbContent.ReadOnly = True
        _rtbContent.BorderStyle = BorderStyle.FixedSingle
        _rtbContent.BackColor = Color.White
        _rtbContent.Font = New Font("Segoe UI", 10F, FontStyle.Regular)
        _rtbContent.DetectUrls = True

        _rightPanel.Controls.Add(_rtbContent)
        _rightPanel.Controls.Add(lblContent)

        _contentLayout.Controls.Add(_leftPanel, 0, 0)
        _contentLayout.Controls.Add(_rightPanel, 1, 0)
    End Sub

    Private Sub BuildButtons()
        _btnClose.Values.Text = "Lukk"
        _btnClose.Size = New Size(120, 38)
        ' Anchored only to the right, the button sits at the right edge of its table cell and is
        ' centred vertically.
        _btnClose.Anchor = AnchorStyles.Right
        _btnClose.Margin = New Padding(0, 6, 0, 0)
        AddHandler _btnClose.Click, Sub(sender, e) Me.Close()
    End Sub

    ''' <summary>
    ''' Any selection event raised while the list is cleared sees Nothing and is ignored. The later
    ''' SelectedIndex = 0 then renders the first listed topic. Calling this again rebuilds both the
    ''' dictionary and the list.
    ''' </summary>
    Private Sub LoadHelpTexts()
        _helpTexts.Clear()

        _helpTexts("Hurtigguide") = ReadEmbeddedText("Linjevakt-Client-Hurtigguide.md")
        _helpTexts("Brukerveiledning") = ReadEmbeddedText("Linjevakt-Client-Hjelp.md")

        _lstTopics.Items.Clear()
        For Each key In _helpTexts.Keys
            _lstTopics.Items.Add(key)
        Next

        If _lstTopics.Items.Count > 0 Then
            _lstTopics.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Manifest resource names carry a namespace and folder prefix, so the file is matched by a
    ''' case-insensitive suffix; if two resources match, the first name returned wins. Failures come
    ''' back as a message string instead of an exception, so the topic still appears and shows that
    ''' message.
    ''' </summary>
    Private Function ReadEmbeddedText(fileName As String) As String
        Dim currentAssembly = Assembly.GetExecutingAssembly()
        Dim resourceName = currentAssembly.GetManifestResourceNames().
            FirstOrDefault(Function(n) n.EndsWith(fileName, StringComparison.OrdinalIgnoreCase))

        If String.IsNullOrWhiteSpace(resourceName) Then
            Return "Fant ikke innebygd hjelpefil: " & fileName
        End If

        Using stream = currentAssembly.GetManifestResourceStream(resourceName)
            If stream Is Nothing Then
                Return "Kunne ikke lese ressurs: " & resourceName
            End If

            Using reader = New StreamReader(stream, Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    Private Sub lstTopics_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' This happens while the list is being cleared or when nothing is selected.
        If _lstTopics.SelectedItem Is Nothing Then Exit Sub

        Dim selectedTopic As String = _lstTopics.SelectedItem.ToString()
        If _helpTexts.ContainsKey(selectedTopic) Then
            RenderMarkdownToRichText(_helpTexts(selectedTopic))
        End If
    End Sub

    ''' <summary>
    ''' Works one line at a time with no inline parsing. Headings (#, ##, ###), "- " bullets and
    ''' single-digit numbered items each get their own size, style or prefix, and everything else is
    ''' body text. For example, "## Oppstart" becomes "Oppstart" at 13 pt bold, while "10. Steg"
    ''' falls to the body branch.
    ''' </summary>
    Private Sub RenderMarkdownToRichText(markdown As String)
        _rtbContent.Clear()
        _rtbContent.SuspendLayout()

        Try
            ' CRLF is folded to LF so both line-ending styles split the same way. Any stray CR
            ' left at a line end is removed by TrimEnd below.
            Dim lines = markdown.Replace(vbCrLf, vbLf).Split({vbLf}, StringSplitOptions.None)

            For Each rawLine In lines
                ' Only trailing whitespace is trimmed. Leading spaces stay, so an indented "  -
                ' item" is not treated as a bullet.
                Dim line = rawLine.TrimEnd()

                If String.IsNullOrWhiteSpace(line) Then
                    AppendFormattedLine("", 10F, FontStyle.Regular, Color.Black, 4)
                ElseIf line.StartsWith("### ") Then
                    AppendFormattedLine(line.Substring(4), 11F, FontStyle.Bold, Color.FromArgb(36, 76, 140), 6)
                ElseIf line.StartsWith("## ") Then
                    AppendFormattedLine(line.Substring(3), 13F, FontStyle.Bold, Color.FromArgb(36, 76, 140), 8)
                ElseIf line.StartsWith("# ") Then
                    AppendFormattedLine(line.Substring(2), 16F, FontStyle.Bold, Color.FromArgb(1, 24, 45), 10)
                ElseIf line.StartsWith("- ") Then
                    AppendFormattedLine("• " & line.Substring(2), 10F, FontStyle.Regular, Color.Black, 2)
                ElseIf line.StartsWith("1. ") OrElse line.StartsWith("2. ") OrElse line.StartsWith("3. ") OrElse
                       line.StartsWith("4. ") OrElse line.StartsWith("5. ") OrElse line.StartsWith("6. ") OrElse
                       line.StartsWith("7. ") OrElse line.StartsWith("8. ") OrElse line.StartsWith("9. ") Then
                    ' Numbered items keep their digits as written and, unlike body text, keep any
                    ' backticks.
                    AppendFormattedLine(line, 10F, FontStyle.Regular, Color.Black, 2)
                Else
                    ' Backticks are stripped so inline code shows as plain text; other markup such
                    ' as ** stays visible.
                    Dim normalized = line.Replace("`", "")
                    AppendFormattedLine(normalized, 10F, FontStyle.Regular, Color.Black, 2)
                End If
            Next

            _rtbContent.SelectionStart = 0
            _rtbContent.SelectionLength = 0
        Finally
            _rtbContent.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Moving the empty selection to the end before setting SelectionFont and SelectionColor makes
    ''' them apply to the text appended next, not to earlier lines. Only whether spacingAfter is
    ''' positive matters: 2 and 10 both add one extra line break, and every current caller passes a
    ''' positive value.
    ''' </summary>
    Private Sub AppendFormattedLine(lineText As String, fontSize As Single, style As FontStyle, lineColor As Color, spacingAfter As Integer)
        _rtbContent.SelectionStart = _rtbContent.TextLength
        _rtbContent.SelectionLength = 0

        ' A Font is created once per (size, style) pair. The renderer uses four pairs, so at most
        ' four fonts exist however often topics are switched.
        If Not _lineFonts.ContainsKey((fontSize, style)) Then
            _lineFonts((fontSize, style)) = New Font("Segoe UI", fontSize, style)
        End If
        _rtbContent.SelectionFont = _lineFonts((fontSize, style))
        _rtbContent.SelectionColor = lineColor
        _rtbContent.AppendText(lineText & Environment.NewLine)

        If spacingAfter > 0 Then
            _rtbContent.AppendText(vbLf)
        End If
    End Sub
End Class
