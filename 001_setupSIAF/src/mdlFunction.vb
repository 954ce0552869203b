' Reads the server name from a fixed ini path and fills the form's two file trees from the import
' folder. The folder's own files go into one tree; in the other, each subfolder becomes a node
' holding that subfolder's files.
Imports System.IO

Module mdlFunction
    Function BuscaServidor()
        Dim Leitor As New StreamReader("C:\siaf\siaf.ini")
        ' The entire file text becomes the server name, and the function always returns True.
        ImpEFD.xServer.Text = Leitor.ReadToEnd
        Leitor.Close()
        Return True
    End Function
    Public Sub carregarArqImportar(ByVal Pasta As String)

        Dim dir As New DirectoryInfo(Pasta)

        If dir.GetFiles.Length > 0 Then
            Dim f As FileInfo
            For Each f In dir.GetFiles
                ImpEFD.arqImportar.Nodes.Add(f.Name)
                If Microsoft.VisualBasic.Right(f.Name, 3) = "TXT" Then
                    ImpEFD.arqImportar.ImageIndex = 0
                ElseIf Microsoft.VisualBasic.Right(f.Name, 3) = "CSV" Then
                    ImpEFD.arqImportar.ImageIndex = 1
                ElseIf Microsoft.VisualBasic.Right(f.Name, 3) = "XLS" Then
                    ImpEFD.arqImportar.ImageIndex = 2
                End If
            Next
        End If
    End Sub
    Public Sub carregarArqImportados(ByVal Pasta As String, ByVal ndPasta As Integer)
        Dim dir As New DirectoryInfo(Pasta)
        Dim dirs() As DirectoryInfo = dir.GetDirectories()

        If dirs.Length > 0 Then
            Dim f As FileInfo
            For Each dir In dirs
                Dim nodeRoot As New TreeNode(dir.Name)
                ImpEFD.arqImportados.Nodes.Add(nodeRoot)

                ' ndPasta holds the index of the node just added, assuming the tree held exactly
                ' ndPasta nodes before the call. For example, with an empty tree and 0, the second
                ' subfolder's files go under node 1.
                For Each f In dir.GetFiles
                    ImpEFD.arqImportados.Nodes(ndPasta).Nodes.Add(f.Name)
                Next

                ' Reassigning the loop variable does not change which folder the For Each visits
                ' next.
                dir = New DirectoryInfo(Pasta)
                dir.Refresh()
                ndPasta += 1
            Next
        End If
    End Sub
End Module
