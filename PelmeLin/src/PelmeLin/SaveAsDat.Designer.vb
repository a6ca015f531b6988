Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaveAsDat
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SaveAsDat))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.lblAamoutTraces = New System.Windows.Forms.Label()
        Me.txtAmTr = New System.Windows.Forms.TextBox()
        Me.DirectoryBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblSpAm = New System.Windows.Forms.Label()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(17, 105)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(17, 9)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(39, 13)
        Me.lblFileName.TabIndex = 1
        Me.lblFileName.Text = "Label1"
        '
        'lblAamoutTraces
        '
        Me.lblAamoutTraces.AutoSize = True
        Me.lblAamoutTraces.Location = New System.Drawing.Point(17, 35)
        Me.lblAamoutTraces.Name = "lblAamoutTraces"
        Me.lblAamoutTraces.Size = New System.Drawing.Size(128, 13)
        Me.lblAamoutTraces.TabIndex = 2
        Me.lblAamoutTraces.Text = "Number of traces to save"
        '
        'txtAmTr
        '
        Me.txtAmTr.Location = New System.Drawing.Point(17, 51)
        Me.txtAmTr.Name = "txtAmTr"
        Me.txtAmTr.Size = New System.Drawing.Size(53, 20)
        Me.txtAmTr.TabIndex = 3
        '
        'lblSpAm
        '
        Me.lblSpAm.AutoSize = True
        Me.lblSpAm.Location = New System.Drawing.Point(466, 13)
        Me.lblSpAm.Name = "lblSpAm"
        Me.lblSpAm.Size = New System.Drawing.Size(13, 13)
        Me.lblSpAm.TabIndex = 18
        Me.lblSpAm.Text = "- "
        '
        'PB
        '
        Me.PB.Location = New System.Drawing.Point(17, 77)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(146, 10)
        Me.PB.TabIndex = 19
        '
        'SaveAsDat
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(174, 144)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.lblSpAm)
        Me.Controls.Add(Me.txtAmTr)
        Me.Controls.Add(Me.lblAamoutTraces)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SaveAsDat"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save as *.dat"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lblAamoutTraces As System.Windows.Forms.Label
    Friend WithEvents txtAmTr As System.Windows.Forms.TextBox
    Friend WithEvents DirectoryBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblSpAm As System.Windows.Forms.Label
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PB As System.Windows.Forms.ProgressBar

End Class
End Namespace
