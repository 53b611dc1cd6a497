Imports System.Windows.Controls
Public Class NoteText
    Inherits TextBox
    ''' <summary>
    ''' Shared, so one TextBox exists for the whole class, not one per NoteText.
    ''' </summary>
    Shared NoteTextBox As TextBox = New TextBox
End Class
