Imports System.Windows.Forms
Imports Krypton.Toolkit
Imports Xunit

Public Class HelpFormTests
    ''' <summary>
    ''' Searches depth first in Controls order and returns the first control of type T, or Nothing
    ''' when none is found.
    ''' </summary>
    Private Shared Function FindControl(Of T As Control)(parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return DirectCast(child, T)
            Dim found = FindControl(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub Opening_ListsBothTopicsAndRendersTheFirstAtOnce()
        Using form As New HelpForm()
            Dim content = FindControl(Of RichTextBox)(form)

            Assert.Equal("Linjevakt - Hjelp", form.Text)
            ' The test expects the window's icon to be exactly one pixel wide.
            Assert.Equal(1, form.Icon.Width)
            Assert.Equal({"Hurtigguide", "Brukerveiledning"}, FindControl(Of ListBox)(form).Items.Cast(Of String)())
            Assert.StartsWith("Hurtigguide" & vbLf, content.Text)
            ' A line feed followed by a bullet shows that list items were turned into bulleted
            ' lines.
            Assert.Contains(vbLf & "• ", content.Text)
            Assert.DoesNotContain("Fant ikke innebygd hjelpefil", content.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingBrukerveiledning_ShowsTheUserGuide()
        Using form As New HelpForm()
            ' Changing the selection is what swaps the text, so the content is read only after
            ' setting it.
            FindControl(Of ListBox)(form).SelectedIndex = 1
            Dim content = FindControl(Of RichTextBox)(form).Text

            Assert.StartsWith("Brukerveiledning" & vbLf, content)
            Assert.Contains("ManagedHosts", content)
        End Using
    End Sub

    <Fact>
    Public Sub Lukk_ClosesTheWindow()
        ' There is no Using block because clicking Lukk disposes the form; showing it modeless
        ' first is what makes closing dispose it.
        Dim form As New HelpForm()
        form.Show()
        Dim closeButton = FindControl(Of KryptonButton)(form)

        ' Values.Text writes the button's own Text, so plain Text reads the label HelpForm set.
        Assert.Equal("Lukk", closeButton.Text)
        closeButton.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub
End Class
