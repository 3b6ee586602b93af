' Lists the PDF files of the folder built from Settings.PathProjet and Settings.ImportWifi in
' CboPDF and shows the selected one in pdfDocumentViewer1. Read_PDF_List fills the combo with file
' names without extension, oldest first. Read_PDF rebuilds the full path from the selected name
' and loads it. On load, the list is filled and the first file is shown. After that, each change
' of selection reloads the viewer, and a confirmed removal deletes the file and then refills the
' list.
Imports System.IO
Imports Support

Namespace NORMENIA
Public Class Frm_view_PDF

    ''' <summary>
    ''' Stays False while the form loads, so that the selection made by Read_PDF_List does not load
    ''' the viewer before the explicit Read_PDF call.
    ''' </summary>
    Private FormReady As Boolean

    Private Sub ButSee_Click(sender As Object, e As EventArgs) Handles ButSee.Click

        Dim RetOk As Boolean

        RetOk = Read_PDF()
        Exit Sub

    End Sub

    Private Sub Frm_view_PDF_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Read_PDF_List sets SelectedIndex to 0, which raises SelectedIndexChanged; with FormReady
        ' False that handler exits, so only the following Read_PDF loads the file.
        FormReady = False
        Read_PDF_List()

        Dim RetOk As Boolean
        RetOk = Read_PDF()
        FormReady = True
        Exit Sub

    End Sub
    Private Sub ButQuit_Click(sender As Object, e As EventArgs) Handles ButQuit.Click
        Me.Close()
        Exit Sub
    End Sub

    Private Sub ButRemove_Click(sender As Object, e As EventArgs) Handles ButRemove.Click

        Dim PDF_dir As String = Path.Combine(Settings.PathProjet, Settings.ImportWifi)

        If CboPDF.Items.Count > 0 Then
            If CboPDF.SelectedIndex < 0 Then Exit Sub

            ' The combo holds names without extension, so ".pdf" is appended again to rebuild the
            ' path that Read_PDF_List stripped.
            Dim FileToRemove As String = Path.Combine(PDF_dir, CboPDF.SelectedItem.ToString & ".pdf")

            If File.Exists(FileToRemove) Then
                Dim Msg As String = "Voulez-vous vraiment effacer le fichier: "
                If Settings.UseFrench = False Then Msg = "Are you sure you want to erase this file: "
                If MsgBox(Msg & CboPDF.SelectedItem.ToString, vbYesNo, My.Application.Info.AssemblyName) = vbYes Then
                    Try
                        File.Delete(FileToRemove)
                        ' Refilling the list selects the first remaining file, and since FormReady
                        ' is True by now, the selection event loads it in the viewer.
                        Dim RetOk As Boolean = Read_PDF_List()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            End If
        End If


    End Sub


    Private Function Read_PDF_List() As Boolean

        Dim PDF_dir As String = Path.Combine(Settings.PathProjet, Settings.ImportWifi)
        CboPDF.Items.Clear()
        Dim Files() As String = Directory.GetFiles(PDF_dir, "*.pdf")

        '===================================================
        ' Trier par order de arrivée des fichiers (date)
        Dim TableDF As DataTable = New DataTable
        Dim ColFile As DataColumn = TableDF.Columns.Add("Fichier", GetType(String))
        Dim ColDate As DataColumn = TableDF.Columns.Add("Date", GetType(DateTime))
        TableDF.AcceptChanges()
        Dim tbRow0 As DataRow
        If Files.Length > 0 Then
            For Each sFic As String In Files
                Dim SaveFileInfo As New FileInfo(sFic)
                ' Je rempli le DataTable
                tbRow0 = TableDF.NewRow
                ' Only the name without extension is kept as the displayed text, and Read_PDF and
                ' ButRemove_Click depend on that form.
                tbRow0("Fichier") = Path.GetFileNameWithoutExtension(sFic)
                tbRow0("Date") = SaveFileInfo.LastWriteTime
                TableDF.Rows.Add(tbRow0)
            Next
            TableDF.AcceptChanges()

            Dim dv As DataView = New DataView(TableDF)
            ' Ascending on LastWriteTime: a file written yesterday comes before one written today,
            ' so the oldest file gets index 0 and is shown first.
            dv.Sort = "Date ASC"
            ' Puis on récupère le triage avec ToTable merci...
            TableDF = dv.ToTable()
            TableDF.AcceptChanges()
            '===================================================

            For Each tbRow1 As DataRow In TableDF.Rows
                CboPDF.Items.Add(tbRow1("Fichier"))
            Next

            If CboPDF.Items.Count > 0 Then
                If CboPDF.SelectedIndex < 0 Then CboPDF.SelectedIndex = 0
            End If

            Try

            Catch ex As Exception

            End Try

            ' True only when the folder held at least one PDF; an empty folder leaves the combo
            ' empty and returns False.
            Return True
        Else
            Return False
        End If

    End Function


    Private Function Read_PDF() As Boolean
        ' ========================================================================
        Dim PDF_dir As String = Path.Combine(Settings.PathProjet, Settings.ImportWifi)

        Try
        If CboPDF.Items.Count > 0 Then
            ' Forces a selection so that SelectedItem is not Nothing when the path is built.
            If CboPDF.SelectedIndex < 0 Then CboPDF.SelectedIndex = 0
            Dim PDF_FileName As String = Path.Combine(PDF_dir, CboPDF.SelectedItem.ToString & ".pdf")
            ' A listed file that no longer exists is skipped silently, and the viewer keeps its
            ' previous content.
            If File.Exists(PDF_FileName) Then pdfDocumentViewer1.LoadFromFile(PDF_FileName)
        End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "NORMENIA", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return True

    End Function


    Private Sub CboPDF_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboPDF.SelectedIndexChanged
        ' Execute seulement si le open form est fini...
        If Not FormReady Then Exit Sub

        ' Runs only after load, for each selection change, including the one made when the list is
        ' refilled after a deletion.
        Read_PDF()

    End Sub


End Class
End Namespace
