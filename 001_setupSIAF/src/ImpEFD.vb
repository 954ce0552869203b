' Drives a monitoring form for file imports. At load it reads the database name and import folder
' from the command line and the server name from an ini file, then fills the grids and trees. A
' timer repeats that refresh and closes the application once the control table ctrlImportacao has
' no rows. The pause, continue and cancel buttons only write a status code to that table. Every
' query opens its own connection from mdlAcesso, which builds it from the form's server and
' database boxes, so those boxes must be filled first.
Imports System.Data.SqlClient

Public Class ImpEFD

    Private Sub carregaLogSIAF()
        Using cn = ConSqlServerAuditor()
            Try
                cn.Open()
                ' Returns the newest 50 entries first, ordered by id rather than by date.
                Dim cSelect As String = "select top 50 dtlog, txlog from logAuditor order by id desc"
                Dim cm As New SqlCommand(cSelect, cn)
                Dim da As New SqlDataAdapter(cm)
                Dim ds As DataTable = New DataTable
                da.Fill(ds)
                ' Column widths are set only after binding, because the grid creates its columns
                ' from the table. With no rows, the grid keeps its previous contents.
                If ds.Rows.Count > 0 Then
                    logSIAF.DataSource = ds
                    logSIAF.Columns(0).Width = 100
                    logSIAF.Columns(1).Width = 1000
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Using
    End Sub
    Private Sub carregaTabelas_Geradas()
        Using cn = ConSqlServer()
            ' Failures here are caught and not shown, so the grid simply keeps what it had.
            Try
                cn.Open()
                Dim cSelect As String = "select * from tabelas_geradas"
                Dim cm As New SqlCommand(cSelect, cn)
                Dim da As New SqlDataAdapter(cm)
                Dim ds As DataTable = New DataTable
                da.Fill(ds)
                If ds.Rows.Count > 0 Then
                    dtgImpEFD.DataSource = ds
                End If
            Catch ex As Exception

            End Try
        End Using
    End Sub

    Private Sub btAtualizar_Click(sender As Object, e As EventArgs) Handles btAtualizar.Click
        carregaTabelas_Geradas()
    End Sub

    Private Sub TimerRefresh_Tick(sender As Object, e As EventArgs) Handles TimerRefresh.Tick
        ' The whole form is reloaded on every tick, before the control check.
        AtualizaForm()
        Using cn = ConSqlServer()
            Try
                cn.Open()
                Dim cStatus As String = "select * from ctrlImportacao"
                Dim cm As New SqlCommand(cStatus, cn)
                Dim da As New SqlDataAdapter(cm)
                Dim ds As DataTable = New DataTable
                da.Fill(ds)
                ' An empty control table is the signal to end the application. A failed query
                ' instead shows a message and leaves it running.
                If ds.Rows.Count = 0 Then
                    Application.Exit()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Using
    End Sub

    Private Sub ImpEFD_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'pega o banco e a pasta de imnportação de arquivos EFD
        Dim args() As String = Environment.GetCommandLineArgs()
        If args.Length > 1 Then
            ' args(0) is the program path and is also checked, but only arguments starting with b:
            ' or p: are used. A later duplicate overwrites an earlier one.
            For Each arg As String In args
                If Mid(arg, 1, 2) = "b:" Then
                    ' Strips the two-character prefix. For example, b:SIAF01 (length 8) takes Mid
                    ' from position 3 for 6 characters, giving SIAF01.
                    xDBase.Text = Mid(arg, 3, Len(arg) - 2)
                End If
                If Mid(arg, 1, 2) = "p:" Then
                    ' The value loses the "p:" prefix and its trailing separator, so "p:C:\efd\"
                    ' and "p:C:\efd" both become "C:\efd".
                    pathArquivos.Text = Mid(arg, 3).TrimEnd("\"c, "/"c)
                End If
            Next
        End If
        ' The server name must be loaded before AtualizaForm, since every connection string reads
        ' it from xServer.
        BuscaServidor()

        AtualizaForm()
    End Sub
    ''' <summary>
    ''' Both trees are cleared before refilling because the loaders only add nodes.
    ''' carregarArqImportados also relies on the tree starting empty, so that node index 0 matches
    ''' the first subfolder.
    ''' </summary>
    Private Sub AtualizaForm()
        carregaTabelas_Geradas()
        arqImportar.Nodes.Clear()
        carregarArqImportar(pathArquivos.Text)
        arqImportados.Nodes.Clear()
        carregarArqImportados(pathArquivos.Text, 0)
        carregaLogSIAF()
    End Sub

    Private Sub btInterromper_Click(sender As Object, e As EventArgs) Handles btInterromper.Click
        Using cn = ConSqlServer()
            Try
                cn.Open()
                ' There is no WHERE clause, so the status of every row in ctrlImportacao is set to
                ' cancelled.
                Dim cUpdate As String = "update ctrlImportacao set idStatus = 'C', nmStatus = 'Cancelado!'"
                Dim cm As New SqlCommand(cUpdate, cn)
                cm.ExecuteReader()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Using
    End Sub

    Private Sub btPausar_Click(sender As Object, e As EventArgs) Handles btPausar.Click
        Using cn = ConSqlServer()
            Try
                cn.Open()
                ' Same table-wide update, with status P.
                Dim cUpdate As String = "update ctrlImportacao set idStatus = 'P', nmStatus = 'Pausado.'"
                Dim cm As New SqlCommand(cUpdate, cn)
                cm.ExecuteReader()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Using
    End Sub

    Private Sub btContinuar_Click(sender As Object, e As EventArgs) Handles btContinuar.Click
        Using cn = ConSqlServer()
            Try
                cn.Open()
                ' Same table-wide update, with status I.
                Dim cUpdate As String = "update ctrlImportacao set idStatus = 'I', nmStatus = 'Importando...'"
                Dim cm As New SqlCommand(cUpdate, cn)
                cm.ExecuteReader()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Using
    End Sub
End Class
