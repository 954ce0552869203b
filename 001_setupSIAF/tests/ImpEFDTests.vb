Imports System.Reflection
Imports setupSIAF

''' <summary>
''' The monitor's jobs through its default instance, as the program runs it: the fields that
''' ImpEFD_Load takes from "b:" and "p:" are filled first, then the form's own code runs.
''' </summary>
Public Class ImpEFDTests
    Implements IClassFixture(Of StandIn), IDisposable

    Private ReadOnly db As StandIn
    Private ReadOnly imp As String
    Private form As ImpEFD

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so this constructor resets both
    ''' databases and the import folder before every test, while the shared fixture keeps one server
    ''' running for all of them.
    ''' </summary>
    Public Sub New(standIn As StandIn)
        db = standIn
        ' The two generated tables give the grid its count of 2; the 'I' and 'P' rows keep an
        ' import pending, and the status tests later see one distinct status after a button
        ' overwrites both rows.
        db.Sqlite("IMPORTACAO", "delete from tabelas_geradas", "delete from ctrlImportacao",
                  "insert into tabelas_geradas values ('reg_0000'), ('reg_C100')",
                  "insert into ctrlImportacao values ('I', 'Importando...'), ('P', 'Pausado.')")
        ' The recursive query counts i from 1 to 51 and inserts 51 log rows, one more than the
        ' grid shows, so the audit test can see that row 1 is left out.
        db.Sqlite("AuditorDB", "delete from logAuditor",
                  "with recursive n(i) as (select 1 union all select i + 1 from n where i < 51) " &
                  "insert into logAuditor select i, '2026-12-16 10:' || i, 'linha ' || i from n")
        imp = Path.Combine(db.Folder, "imp")
        ' Deleting the folder first removes files an earlier test added, such as NOVO.TXT from the
        ' timer test.
        If Directory.Exists(imp) Then Directory.Delete(imp, True)
        ' Files at the top of the folder are the ones waiting to be imported, and files inside
        ' subfolders are listed as imported under a node for each subfolder.
        Directory.CreateDirectory(Path.Combine(imp, "lote1"))
        Directory.CreateDirectory(Path.Combine(imp, "lote2"))
        File.WriteAllText(Path.Combine(imp, "NOTAS.CSV"), "")
        File.WriteAllText(Path.Combine(imp, "lote1", "a.TXT"), "")
        File.WriteAllText(Path.Combine(imp, "lote1", "b.TXT"), "")
        File.WriteAllText(Path.Combine(imp, "lote2", "c.XLS"), "")
    End Sub

    ''' <summary>The default instance with b:IMPORTACAO and p:&lt;imp folder&gt; taken.</summary>
    Private Function Monitor() As ImpEFD
        ' My.Forms hands back the same default instance until it is disposed, so keeping it in a
        ' field lets Dispose close it and gives the next test a fresh form.
        form = setupSIAF.My.MyProject.Forms.ImpEFD
        form.xDBase.Text = "IMPORTACAO"
        form.pathArquivos.Text = imp
        Return form
    End Function

    Private Shared Function Names(nodes As TreeNodeCollection) As String()
        ' The names are sorted so that the assertions do not depend on the order in which files
        ' were listed or nodes were added.
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(t) t).ToArray()
    End Function

    Private Shared Sub Tick(form As ImpEFD)
        ' OnTick is protected, so reflection raises the Tick event at once on this thread, with no
        ' interval to wait for and no message loop.
        GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.TimerRefresh, {EventArgs.Empty})
    End Sub

    Private Function Statuses() As String
        ' The distinct keyword folds identical rows together, so after a button sets every row the
        ' result is a single line, while the seeded data would give two lines.
        Return db.Sqlite("IMPORTACAO", "select distinct idStatus || ' ' || nmStatus from ctrlImportacao").Trim()
    End Function

    <Fact>
    Public Sub Start_opens_the_default_instance_and_reads_the_server_from_siaf_ini()
        Dim form = Monitor()
        Dim application = setupSIAF.My.MyProject.Application
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' The application framework calls OnCreateMainForm at startup, so calling it and then
        ' comparing MainForm checks that the main form is this same default instance.
        application.GetType().GetMethod("OnCreateMainForm", flags).Invoke(application, Nothing)
        Assert.Same(form, application.GetType().GetProperty("MainForm", flags).GetValue(application))
        BuscaServidor()
        Assert.Equal(db.Server, form.xServer.Text)

        ' Started as its users start it, with a "p:" folder that has no trailing separator: it
        ' loads without an error and, with no import pending, closes itself at its first refresh.
        db.Sqlite("IMPORTACAO", "delete from ctrlImportacao")
        ' The built program runs under mono in its own process, and the 60000 ms limit makes a
        ' form that never closes fail the test instead of hanging it.
        Using monitor = StandIn.Start("mono", "setupSIAF.exe", "b:IMPORTACAO", "p:" & imp)
            Assert.True(monitor.WaitForExit(60000))
            ' Empty standard output together with exit code 0 is what this test treats as a load
            ' with no error.
            Assert.Equal("", monitor.StandardOutput.ReadToEnd())
            Assert.Equal(0, monitor.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub Files_to_import_are_the_folder_files_and_their_extension_sets_the_icon()
        Dim form = Monitor()
        carregarArqImportar(form.pathArquivos.Text)
        Assert.Equal({"NOTAS.CSV"}, Names(form.arqImportar.Nodes))
        Assert.Equal(1, form.arqImportar.ImageIndex)
    End Sub

    <Fact>
    Public Sub Imported_files_are_listed_under_their_subfolder()
        Dim form = Monitor()
        carregarArqImportados(form.pathArquivos.Text, 0)
        Assert.Equal({"lote1", "lote2"}, Names(form.arqImportados.Nodes))
        Dim lote1 = form.arqImportados.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "lote1")
        Dim lote2 = form.arqImportados.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "lote2")
        Assert.Equal({"a.TXT", "b.TXT"}, Names(lote1.Nodes))
        Assert.Equal({"c.XLS"}, Names(lote2.Nodes))
    End Sub

    <Fact>
    Public Sub Generated_tables_load_at_start_and_on_Atualizar()
        Dim form = Monitor()
        form.Show()
        ' The count equals the two rows the constructor inserted, and inserting a third row only
        ' shows after the click reloads the grid.
        Assert.Equal(2, form.dtgImpEFD.Rows.Count)
        db.Sqlite("IMPORTACAO", "insert into tabelas_geradas values ('reg_D100')")
        form.btAtualizar.PerformClick()
        Assert.Equal(3, form.dtgImpEFD.Rows.Count)
    End Sub

    <Fact>
    Public Sub Audit_log_shows_the_50_newest_lines_newest_first()
        Dim form = Monitor()
        form.Show()
        Assert.Equal(50, form.logSIAF.Rows.Count)
        Assert.Equal("linha 51", form.logSIAF.Rows(0).Cells("txlog").Value)
        Assert.Equal("linha 2", form.logSIAF.Rows(49).Cells("txlog").Value)
        Assert.Equal({100, 1000}, {form.logSIAF.Columns("dtlog").Width, form.logSIAF.Columns("txlog").Width})
    End Sub

    <Fact>
    Public Sub Pause_sets_every_import_paused()
        Dim form = Monitor()
        form.Show()
        form.btPausar.PerformClick()
        Assert.Equal("P Pausado.", Statuses())
    End Sub

    <Fact>
    Public Sub Continue_sets_every_import_importing()
        Dim form = Monitor()
        form.Show()
        form.btContinuar.PerformClick()
        Assert.Equal("I Importando...", Statuses())
    End Sub

    <Fact>
    Public Sub Stop_sets_every_import_cancelled()
        Dim form = Monitor()
        form.Show()
        form.btInterromper.PerformClick()
        ' 'C Cancelado!' is not among the seeded statuses, so this result can only come from the
        ' button writing it.
        Assert.Equal("C Cancelado!", Statuses())
    End Sub

    <Fact>
    Public Sub Timer_reloads_the_form_and_closes_it_when_no_import_is_pending()
        Dim form = Monitor()
        form.Show()
        ' A file added after Show can only appear in the tree if the tick reloads it.
        File.WriteAllText(Path.Combine(imp, "NOVO.TXT"), "")
        Tick(form)
        Assert.Equal({"NOTAS.CSV", "NOVO.TXT"}, Names(form.arqImportar.Nodes))
        Assert.False(form.IsDisposed)
        ' With no rows left in ctrlImportacao no import is pending, so the next tick must close
        ' and dispose the form.
        db.Sqlite("IMPORTACAO", "delete from ctrlImportacao")
        Tick(form)
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub A_failing_query_leaves_the_generated_tables_grid_as_it_was()
        Dim form = Monitor()
        form.Show()
        ' Switching to AuditorDB makes the refresh query fail, and the grid must still hold the
        ' two rows it loaded at Show.
        form.xDBase.Text = "AuditorDB"
        form.btAtualizar.PerformClick()
        Assert.Equal(2, form.dtgImpEFD.Rows.Count)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The field is set only by Monitor, so tests that never called it have no form to dispose.
        If form IsNot Nothing Then form.Dispose()
    End Sub
End Class
