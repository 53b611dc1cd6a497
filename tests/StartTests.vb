Imports System.IO
Imports Xunit

''' <summary>
''' The start's data discovery: the translations found in the bible folder.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub FillSoftwarefileListsEachTranslationAndSkipsOtherFiles()
        Dim dir As String = NewFolder()
        MakeBible(Path.Combine(dir, "a.bem"), "Persian", "r")
        MakeBible(Path.Combine(dir, "b.bem"), "English", "l")
        MakeBible(Path.Combine(dir, "c.bemx"), "Hidden", "r")

        ' The folder holds two .bem files and one .bemx file. Only the two with the exact
        ' extension count as translations.
        CheckFolderandFile.fillSoftwarefile(dir, ".bem", 4)

        ' The two translations fill the first slots, and they are sorted by file name so the
        ' assertions don't depend on the order in which the folder is listed.
        Dim found = CheckFolderandFile.biblefilename.Take(2).OrderBy(Function(b) b.FileName).ToArray()
        ' The array has three slots for two translations, and the unused third slot stays empty,
        ' as the last assertion checks.
        Assert.Equal(3, CheckFolderandFile.biblefilename.Length)
        Assert.Equal({"a.bem", "b.bem"}, found.Select(Function(b) b.FileName))
        Assert.Equal({"Persian", "English"}, found.Select(Function(b) b.TabName))
        Assert.Equal({"about Persian", "about English"}, found.Select(Function(b) b.TabToolTip))
        Assert.Equal({"r", "l"}, found.Select(Function(b) b.lan))
        Assert.Equal(New Byte() {1, 1}, found.Select(Function(b) b.type))
        Assert.Null(CheckFolderandFile.biblefilename(2).FileName)
    End Sub
End Class
