Partial Public Class Bookmark
    Inherits System.Windows.Window

    '''<summary>
    '''Plus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Plus As Global.System.Windows.Controls.Button

    '''<summary>
    '''rtbTextContent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents rtbTextContent As Global.System.Windows.Controls.RichTextBox

    '''<summary>
    '''VerseText control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents VerseText As Global.System.Windows.Documents.FlowDocument

    '''<summary>
    '''Bookmarktext control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Bookmarktext As Global.System.Windows.Controls.ComboBox

    '''<summary>
    '''Chapter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Chapter As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''Verse1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Verse1 As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''Verse2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Verse2 As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''Clear control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Clear As Global.System.Windows.Controls.Button

    '''<summary>
    '''Translatelist control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Translatelist As Global.System.Windows.Controls.ComboBox

    '''<summary>
    '''Downbtm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Downbtm As Global.System.Windows.Controls.Button

    '''<summary>
    '''Rightbtm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Rightbtm As Global.System.Windows.Controls.Button

    '''<summary>
    '''Leftbtm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Leftbtm As Global.System.Windows.Controls.Button

    '''<summary>
    '''Upbtm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents Upbtm As Global.System.Windows.Controls.Button

    '''<summary>
    '''FontSizetxt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents FontSizetxt As Global.System.Windows.Controls.ComboBox
End Class
