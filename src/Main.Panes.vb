' Builds the main window's docking panes at runtime and applies a highlight to selected text. The
' pane contents come from the filename arrays on CheckFolderandFile: the commentary tree lists one
' entry per commentary file, and one reader pane is created per Bible file. The created objects
' are kept in the window's shared arrays tab, fd, fdr, fdRef, fdrRef and rPan.
' selectionforHighlight reads fdr, so AddBibleTabHeader must have filled that array before it
' runs. Most routines swallow exceptions, so a failure part-way leaves the panes that were already
' added in place.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Markup
Imports Telerik

Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Docking
Imports Telerik.Windows.Controls.Navigation
Imports System.Runtime.InteropServices


Partial Public Class Main
    Inherits System.Windows.Window

    '---Commentary
    Public Sub ADDcomentarytree()
        Try
            ' Clearing first lets this routine be called again without duplicating entries.
            Comentarytree.Items.Clear()
            Comentarytree.FlowDirection = Windows.FlowDirection.RightToLeft
            Dim isi As Byte

            ' The loop stops one short of UBound, so the array's final slot gets no tree item.
            For isi = LBound(CheckFolderandFile.Commentaryfilename) To UBound(CheckFolderandFile.Commentaryfilename) - 1
                Dim myitem As New RadTreeViewItem
                myitem.Header = CheckFolderandFile.Commentaryfilename(isi).TabName
                ' Colours alternate by index, giving green for 0, red for 1 and green again for 2,
                ' so neighbouring entries stay distinct.
                If isi Mod 2 = 0 Then
                    myitem.Foreground = New SolidColorBrush(Colors.Green)
                Else
                    myitem.Foreground = New SolidColorBrush(Colors.Red)
                End If

                myitem.ToolTip = CheckFolderandFile.Commentaryfilename(isi).TabToolTip
                Comentarytree.Items.Add(myitem)
            Next

        Catch ex As Exception

        End Try


    End Sub

    Sub addrichtext()
        ' Sets the shared txtNote box up as a right-to-left, wrapping, multi-line editor before it
        ' is placed in the pane.
        With txtNote
            .FlowDirection = Windows.FlowDirection.RightToLeft
            .FontFamily = New FontFamily("B Nazanin")
            .FontSize = 18
            .TextWrapping = Windows.TextWrapping.Wrap
            .AcceptsReturn = True
            .VerticalScrollBarVisibility = Controls.ScrollBarVisibility.Auto
        End With
        ' The box becomes the pane's entire content and replaces whatever the pane held before.
        EditorPan.Content = txtNote
        ' The pane is a tab whose content sits in its group, so the box's LostFocus does not pass
        ' through the pane: the note is saved from the box itself.
        AddHandler txtNote.LostFocus, AddressOf EditorPan_LostFocus
    End Sub
    Private Sub AddBibleTabHeader()
        Try
            Dim isiFile As Byte
            Dim docmargin As Thickness
            ' num restarts at zero on every call, and num - 1 is the array slot filled in each
            ' pass.
            num = 0
            isiFile = 0

            Dim LboundB, UboundB As Integer
            LboundB = LBound(CheckFolderandFile.biblefilename)
            UboundB = UBound(CheckFolderandFile.biblefilename)
            ' The three arrays are resized together so that tab(k), fd(k) and fdr(k) always belong
            ' to the same Bible file k.
            ReDim tab(UboundB)
            ReDim fd(UboundB)
            ReDim fdr(UboundB)
            ' Like the commentary loop, this loop skips the final slot of biblefilename, so each
            ' array ends with one unfilled entry.
            For isiFile = LboundB To UboundB - 1
                num = num + 1
                tab(num - 1) = New Pan
                fd(num - 1) = New TabDoc
                fdr(num - 1) = New TabDocReader
                With tab(num - 1)
                    .Name = "MainTop_" & num
                    .Header = CheckFolderandFile.biblefilename(num - 1).TabName
                    .ContextMenuTemplate = Nothing
                    .CanUserClose = False
                    ' The pane's Tag holds its zero-based array index, which ties the pane back to
                    ' its fd and fdr entries.
                    .Tag = num - 1
                End With
                With fd(num - 1)
                    .Name = "FlowDocument_" & num
                    .LineHeight = 1
                    ' The page padding is 15 at the top and bottom and 25 at the left and right.
                    docmargin.Top = 15
                    docmargin.Bottom = 15
                    docmargin.Right = 25
                    docmargin.Left = 25
                    .PagePadding = docmargin
                End With
                With fdr(num - 1)
                    .Name = "FlowDocumentReader_" & num
                    ' Scroll mode shows the document as one continuous column. Zoom is allowed
                    ' between 80 and 800 percent and starts at 100.
                    .ViewingMode = FlowDocumentReaderViewingMode.Scroll
                    .FontSize = 16
                    .MaxZoom = 800
                    .MinZoom = 80
                    .Zoom = 100
                    Dim margin As Thickness
                    margin.Bottom = 10
                    margin.Left = 10
                    margin.Right = 10
                    margin.Top = 10
                End With

                ' Only a lan value of exactly "l" gives left-to-right layout. Every other value
                ' gives right-to-left layout with the larger 18-point font.
                If CheckFolderandFile.biblefilename(num - 1).lan = "l" Then
                    fdr(num - 1).FlowDirection = Windows.FlowDirection.LeftToRight
                    fd(num - 1).FlowDirection = Windows.FlowDirection.LeftToRight
                Else
                    fdr(num - 1).FlowDirection = Windows.FlowDirection.RightToLeft
                    fd(num - 1).FlowDirection = Windows.FlowDirection.RightToLeft
                    fd(num - 1).FontFamily = New FontFamily("B Nazanin")
                    fd(num - 1).FontSize = 18
                End If
                fdr(num - 1).Document = fd(num - 1)
                tab(num - 1).Content = fdr(num - 1)
                ' Panes are docked in array order, so the tab order follows the order of
                ' biblefilename.
                MainRadGroupPanel.AddItem(tab(num - 1), Docking.DockPosition.Right)
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub selectionforHighlight()
        ' On Error Resume Next skips any failing statement, so a bad tab index or an empty
        ' selection produces no error.
        On Error Resume Next
        Dim j As Integer
        Dim i As Integer
        ' giveTab is treated as 1-based. A value of 0 falls back to the first reader, so for
        ' example 3 selects fdr(2).
        Dim tabnum As Byte = TabDocReader.giveTab
        If tabnum = 0 Then
            tabnum = 1
        End If
        Dim selectionS = fdr(tabnum - 1).Selection.Start
        Dim selectionE = fdr(tabnum - 1).Selection.End
0:
        Dim Sel As New TextRange(selectionS, selectionE)
        ' i and j are the character counts of the text from the start of the document up to the
        ' selection's start and end. Their difference equals the selection's length in characters.
        i = New TextRange(fdr(tabnum - 1).Document.ContentStart, fdr(tabnum - 1).Selection.Start).Text.Length
        j = New TextRange(fdr(tabnum - 1).Document.ContentStart, fdr(tabnum - 1).Selection.End).Text.Length

        MsgBox(i & " _ " & j)
        ' The formatting is applied to the selected range itself, so the highlight is bold red
        ' text inside the reader's document.
        Sel.ApplyPropertyValue(TextElement.FontWeightProperty, FontWeights.Bold)
        Sel.ApplyPropertyValue(TextElement.ForegroundProperty, New SolidColorBrush(Colors.Red))
    End Sub

    ''' <summary>
    ''' Buttom tab
    ''' </summary>
    Private Sub AddButtomTab()
        Try
            ' Each array gets three slots, but only slots 0 and 1 are filled below.
            ReDim fdRef(2)
            ReDim fdrRef(2)
            ReDim rPan(2)

            fdRef(0) = New RefDoc
            fdrRef(0) = New RefTabDocReader
            rPan(0) = New Pan
            fdRef(1) = New RefDoc
            fdrRef(1) = New RefTabDocReader
            rPan(1) = New Pan


            ' The first reference pane gets explicit names on its document, reader and pane. The
            ' second pane is left unnamed.
            With fdRef(0)
                .Name = "crfText"
                .Tag = 0
                .FlowDirection = Windows.FlowDirection.RightToLeft
                .FlowDirection = Windows.FlowDirection.RightToLeft
                .FontFamily = New FontFamily("B Nazanin")
                .FontSize = 18
                .LineHeight = 1
                Dim margin As Thickness
                margin.Top = 15
                margin.Bottom = 15
                margin.Right = 25
                margin.Left = 25
                .PagePadding = margin
            End With

            With fdrRef(0)
                .Name = "fdrREF"
                .ViewingMode = FlowDocumentReaderViewingMode.Scroll
                .FlowDirection = Windows.FlowDirection.RightToLeft
                .FlowDirection = Windows.FlowDirection.RightToLeft
                .FontFamily = New FontFamily("B Nazanin")
                .FontSize = 16
                .MaxZoom = 800
                .MinZoom = 80
                ' Both reference readers open at 90 percent zoom, a little smaller than the Bible
                ' readers.
                .Zoom = 90
            End With

            With rPan(0)
                .Name = "rPanREF"
                .Header = "آیات مرتبط"
                .ContextMenuTemplate = Nothing
                .CanUserClose = False
                .Tag = 0
                .FontSize = 14
            End With
            ' Each document is attached to its reader, and each reader is then set as its pane's
            ' content, mirroring the order used for the Bible tabs.
            fdrRef(0).Document = fdRef(0)
            rPan(0).Content = fdrRef(0)
            With fdRef(1)
                .Tag = 0
                .FlowDirection = Windows.FlowDirection.RightToLeft
                .FlowDirection = Windows.FlowDirection.RightToLeft
                .FontFamily = New FontFamily("B Nazanin")
                .FontSize = 18
                .LineHeight = 1
                Dim margin As Thickness
                margin.Top = 15
                margin.Bottom = 15
                margin.Right = 25
                margin.Left = 25
                .PagePadding = margin
            End With

            With fdrRef(1)
                .ViewingMode = FlowDocumentReaderViewingMode.Scroll

                .FlowDirection = Windows.FlowDirection.RightToLeft
                .FlowDirection = Windows.FlowDirection.RightToLeft
                .FontFamily = New FontFamily("B Nazanin")
                .FontSize = 16
                .MaxZoom = 800
                .MinZoom = 80
                .Zoom = 90
            End With

            With rPan(1)
                .Header = "بررسی یک آیه در ترجمه‌ها مختلف"
                .ContextMenuTemplate = Nothing
                .CanUserClose = False
                .FontSize = 14
                .Tag = 0
            End With
            fdrRef(1).Document = fdRef(1)
            rPan(1).Content = fdrRef(1)
            ' Both reference panes go into MainRadGroupPane3 on the right. rPan(0) is added first,
            ' so it comes before rPan(1) in the group.
            MainRadGroupPane3.AddItem(rPan(0), Telerik.Windows.Controls.Docking.DockPosition.Right)
            MainRadGroupPane3.AddItem(rPan(1), Telerik.Windows.Controls.Docking.DockPosition.Right)
        Catch ex As Exception
        End Try
    End Sub


End Class
