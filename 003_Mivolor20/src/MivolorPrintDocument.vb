' Prints one page per entry of FileNames, drawing that image at the top-left margin and the
' matching entry of Texts below it, one line per CRLF-separated piece. A page counter indexes both
' arrays, so Texts needs at least as many entries as FileNames. OnBeginPrint resets the counter,
' and OnPrintPage advances it until the last file index is printed. Errors on a page are logged
' and that page still counts.
Imports System.Drawing.Printing

Public Class MivolorPrintDocument
    Inherits PrintDocument

    Private _pagecounter As Integer = 0

    Private margins As New Printing.Margins(100, 100, 100, 100)


    Public FileNames As String() = {}
    Public Texts As String() = {}


    Public Sub New()
        MyBase.New()
        ' StandardPrintController prints without showing a progress dialog.
        Me.PrintController = New StandardPrintController()
        DefaultPageSettings.Margins = margins
    End Sub

    Protected Overrides Sub OnBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
        MyBase.OnBeginPrint(e)

        ' Resetting here lets the same document be printed again from the first image.
        _pagecounter = 0

    End Sub

    Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        MyBase.OnPrintPage(e)

        Try


            Dim fnt As Font
            Dim lineNumber As Integer = 1
            Dim fntheigt As Integer = 16
            Dim arrayText As String()
            Dim img As Image


            fnt = New Font("Arial", 10)

            Dim xPos As Single = e.MarginBounds.Left
            Dim yPos As Single = e.MarginBounds.Top

            arrayText = Texts(_pagecounter).Split(New String() {vbCrLf}, StringSplitOptions.None)
            img = Image.FromFile(FileNames(_pagecounter))
            e.Graphics.DrawImage(img, xPos, yPos)

            yPos = yPos + img.Height
            img.Dispose()

            For i As Integer = 0 To arrayText.Length - 1
                ' lineNumber starts at 1, so the first line sits 16 units below the image and the
                ' next at 32.
                e.Graphics.DrawString(arrayText(i), fnt, Brushes.Black, xPos, yPos + (lineNumber * fntheigt))
                lineNumber = lineNumber + 1
            Next
            fnt.Dispose()
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorPrintDocument.vb", "PrintPage", ex.ToString), "Error")
        End Try


        ' With an empty FileNames, the first page's lookups fail and are logged, then 0 >= -1 ends
        ' printing after that one page.
        If (_pagecounter >= FileNames.Length - 1) Then
            e.HasMorePages = False
        Else
            _pagecounter = _pagecounter + 1
            e.HasMorePages = True
        End If
    End Sub

    Protected Overrides Sub OnEndPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
        MyBase.OnEndPrint(e)

    End Sub


End Class
