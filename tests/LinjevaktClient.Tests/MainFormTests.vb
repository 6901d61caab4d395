Imports System.Globalization
Imports Xunit

Public Class MainFormTests
    <Fact>
    Public Sub ResourceManager_FindsItsResourceSet()
        ' GetResourceSet is called with createIfNotExists and tryParents both True; a non-null
        ' result means MainForm's invariant-culture resources were found.
        Dim resourceManager = Global.Linjevakt.Client.Linjevakt.Client.MainForm.ResourceManager
        Assert.NotNull(resourceManager.GetResourceSet(CultureInfo.InvariantCulture, True, True))
    End Sub
End Class
