' Stand-in for the Krypton.Toolkit package, which no registry here serves. It holds only what
' src/HelpForm.vb calls, on plain Windows Forms controls; the palette is stored, not drawn.
Imports System.Windows.Forms

Public Enum PaletteMode
    [Default] = 0
End Enum

Public Class KryptonForm
    Inherits Form

    Public Property PaletteMode As PaletteMode
End Class

Public Class KryptonButton
    Inherits Button

    Public ReadOnly Property Values As ButtonValues

    Public Sub New()
        Values = New ButtonValues(Me)
    End Sub
End Class

''' <summary>
''' Values.Text is the text the owning button shows.
''' </summary>
Public Class ButtonValues
    Private ReadOnly _owner As Control

    Public Sub New(owner As Control)
        _owner = owner
    End Sub

    Public Property Text As String
        Get
            Return _owner.Text
        End Get
        Set(value As String)
            _owner.Text = value
        End Set
    End Property
End Class
