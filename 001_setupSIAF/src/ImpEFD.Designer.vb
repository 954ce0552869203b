<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpEFD
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImpEFD))
        Me.btAtualizar = New System.Windows.Forms.Button()
        Me.dtgImpEFD = New System.Windows.Forms.DataGridView()
        Me.TimerRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.xServer = New System.Windows.Forms.TextBox()
        Me.xDBase = New System.Windows.Forms.TextBox()
        Me.btContinuar = New System.Windows.Forms.Button()
        Me.btPausar = New System.Windows.Forms.Button()
        Me.btInterromper = New System.Windows.Forms.Button()
        Me.arqImportados = New System.Windows.Forms.TreeView()
        Me.imgArquivos = New System.Windows.Forms.ImageList(Me.components)
        Me.arqImportar = New System.Windows.Forms.TreeView()
        Me.pathArquivos = New System.Windows.Forms.TextBox()
        Me.logSIAF = New System.Windows.Forms.DataGridView()
        CType(Me.dtgImpEFD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.logSIAF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btAtualizar
        '
        Me.btAtualizar.Location = New System.Drawing.Point(12, 22)
        Me.btAtualizar.Name = "btAtualizar"
        Me.btAtualizar.Size = New System.Drawing.Size(57, 23)
        Me.btAtualizar.TabIndex = 0
        Me.btAtualizar.Text = "Atualizar"
        Me.btAtualizar.UseVisualStyleBackColor = True
        '
        'dtgImpEFD
        '
        Me.dtgImpEFD.AllowUserToAddRows = False
        Me.dtgImpEFD.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.dtgImpEFD.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dtgImpEFD.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dtgImpEFD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtgImpEFD.Location = New System.Drawing.Point(12, 51)
        Me.dtgImpEFD.Name = "dtgImpEFD"
        Me.dtgImpEFD.Size = New System.Drawing.Size(470, 333)
        Me.dtgImpEFD.TabIndex = 1
        '
        'TimerRefresh
        '
        Me.TimerRefresh.Enabled = True
        Me.TimerRefresh.Interval = 10000
        '
        'xServer
        '
        Me.xServer.Location = New System.Drawing.Point(181, 26)
        Me.xServer.Name = "xServer"
        Me.xServer.ReadOnly = True
        Me.xServer.Size = New System.Drawing.Size(140, 20)
        Me.xServer.TabIndex = 2
        Me.xServer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'xDBase
        '
        Me.xDBase.Location = New System.Drawing.Point(335, 26)
        Me.xDBase.Name = "xDBase"
        Me.xDBase.ReadOnly = True
        Me.xDBase.Size = New System.Drawing.Size(140, 20)
        Me.xDBase.TabIndex = 3
        Me.xDBase.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btContinuar
        '
        Me.btContinuar.BackgroundImage = CType(resources.GetObject("btContinuar.BackgroundImage"), System.Drawing.Image)
        Me.btContinuar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btContinuar.Location = New System.Drawing.Point(75, 18)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(30, 30)
        Me.btContinuar.TabIndex = 7
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btPausar
        '
        Me.btPausar.BackgroundImage = CType(resources.GetObject("btPausar.BackgroundImage"), System.Drawing.Image)
        Me.btPausar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btPausar.Location = New System.Drawing.Point(111, 18)
        Me.btPausar.Name = "btPausar"
        Me.btPausar.Size = New System.Drawing.Size(30, 30)
        Me.btPausar.TabIndex = 8
        Me.btPausar.UseVisualStyleBackColor = True
        '
        'btInterromper
        '
        Me.btInterromper.BackgroundImage = CType(resources.GetObject("btInterromper.BackgroundImage"), System.Drawing.Image)
        Me.btInterromper.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btInterromper.Location = New System.Drawing.Point(147, 18)
        Me.btInterromper.Name = "btInterromper"
        Me.btInterromper.Size = New System.Drawing.Size(30, 30)
        Me.btInterromper.TabIndex = 9
        Me.btInterromper.UseVisualStyleBackColor = True
        '
        'arqImportados
        '
        Me.arqImportados.ImageIndex = 0
        Me.arqImportados.ImageList = Me.imgArquivos
        Me.arqImportados.Location = New System.Drawing.Point(498, 224)
        Me.arqImportados.Name = "arqImportados"
        Me.arqImportados.SelectedImageIndex = 0
        Me.arqImportados.Size = New System.Drawing.Size(674, 160)
        Me.arqImportados.TabIndex = 11
        '
        'imgArquivos
        '
        Me.imgArquivos.ImageStream = CType(resources.GetObject("imgArquivos.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgArquivos.TransparentColor = System.Drawing.Color.Transparent
        Me.imgArquivos.Images.SetKeyName(0, "icon_txt.png")
        Me.imgArquivos.Images.SetKeyName(1, "icon_csv.png")
        Me.imgArquivos.Images.SetKeyName(2, "icon_xls.png")
        '
        'arqImportar
        '
        Me.arqImportar.ImageIndex = 0
        Me.arqImportar.ImageList = Me.imgArquivos
        Me.arqImportar.Location = New System.Drawing.Point(498, 51)
        Me.arqImportar.Name = "arqImportar"
        Me.arqImportar.SelectedImageIndex = 0
        Me.arqImportar.Size = New System.Drawing.Size(674, 160)
        Me.arqImportar.TabIndex = 12
        '
        'pathArquivos
        '
        Me.pathArquivos.Location = New System.Drawing.Point(498, 26)
        Me.pathArquivos.Name = "pathArquivos"
        Me.pathArquivos.ReadOnly = True
        Me.pathArquivos.Size = New System.Drawing.Size(674, 20)
        Me.pathArquivos.TabIndex = 13
        Me.pathArquivos.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'logSIAF
        '
        Me.logSIAF.AllowUserToAddRows = False
        Me.logSIAF.AllowUserToDeleteRows = False
        Me.logSIAF.AllowUserToResizeColumns = False
        Me.logSIAF.AllowUserToResizeRows = False
        Me.logSIAF.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.logSIAF.Location = New System.Drawing.Point(12, 403)
        Me.logSIAF.Name = "logSIAF"
        Me.logSIAF.ReadOnly = True
        Me.logSIAF.Size = New System.Drawing.Size(1160, 142)
        Me.logSIAF.TabIndex = 14
        '
        'ImpEFD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1184, 561)
        Me.Controls.Add(Me.logSIAF)
        Me.Controls.Add(Me.pathArquivos)
        Me.Controls.Add(Me.arqImportar)
        Me.Controls.Add(Me.arqImportados)
        Me.Controls.Add(Me.btInterromper)
        Me.Controls.Add(Me.btPausar)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.xDBase)
        Me.Controls.Add(Me.xServer)
        Me.Controls.Add(Me.dtgImpEFD)
        Me.Controls.Add(Me.btAtualizar)
        Me.Location = New System.Drawing.Point(50, 50)
        Me.MaximizeBox = False
        Me.Name = "ImpEFD"
        Me.ShowIcon = False
        Me.Text = "SIAF 3.0 - Monitor de Importações"
        CType(Me.dtgImpEFD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.logSIAF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btAtualizar As Button
    Friend WithEvents dtgImpEFD As DataGridView
    Friend WithEvents TimerRefresh As Timer
    Friend WithEvents xServer As TextBox
    Friend WithEvents xDBase As TextBox
    Friend WithEvents btContinuar As Button
    Friend WithEvents btPausar As Button
    Friend WithEvents btInterromper As Button
    Friend WithEvents arqImportados As TreeView
    Friend WithEvents arqImportar As TreeView
    Friend WithEvents imgArquivos As ImageList
    Friend WithEvents pathArquivos As TextBox
    Friend WithEvents logSIAF As DataGridView
End Class
