<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PantallaPrincipal
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PantallaPrincipal))
        Me.savepattern = New System.Windows.Forms.Button
        Me.ComboPatterns = New System.Windows.Forms.ComboBox
        Me.loadpattern = New System.Windows.Forms.Button
        Me.mapa = New System.Windows.Forms.PictureBox
        Me.LoadFlowerMap = New System.Windows.Forms.Button
        Me.SaveFlowerMap = New System.Windows.Forms.Button
        Me.SaveSAV = New System.Windows.Forms.Button
        Me.TanComboBox = New System.Windows.Forms.ComboBox
        Me.HairColorComboBox = New System.Windows.Forms.ComboBox
        Me.HairStyleComboBox = New System.Windows.Forms.ComboBox
        Me.FaceComboBox = New System.Windows.Forms.ComboBox
        Me.ComboPlayer = New System.Windows.Forms.ComboBox
        Me.ComboNeighbor = New System.Windows.Forms.ComboBox
        Me.DeleteNeighbor = New System.Windows.Forms.Button
        Me.InfoNeighbor = New System.Windows.Forms.Button
        Me.LabelPlayer = New System.Windows.Forms.Label
        Me.Copyright = New System.Windows.Forms.Label
        Me.LabelPattern = New System.Windows.Forms.Label
        Me.PicturePattern = New System.Windows.Forms.PictureBox
        Me.LabelNeighbor = New System.Windows.Forms.Label
        CType(Me.mapa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicturePattern, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'savepattern
        '
        Me.savepattern.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.savepattern.Location = New System.Drawing.Point(480, 275)
        Me.savepattern.Name = "savepattern"
        Me.savepattern.Size = New System.Drawing.Size(159, 29)
        Me.savepattern.TabIndex = 13
        Me.savepattern.Text = "Export pattern..."
        '
        'ComboPatterns
        '
        Me.ComboPatterns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPatterns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboPatterns.FormattingEnabled = True
        Me.ComboPatterns.Items.AddRange(New Object() {"Pattern 1", "Pattern 2", "Pattern 3", "Pattern 4", "Pattern 5", "Pattern 6", "Pattern 7", "Pattern 8"})
        Me.ComboPatterns.Location = New System.Drawing.Point(524, 142)
        Me.ComboPatterns.Name = "ComboPatterns"
        Me.ComboPatterns.Size = New System.Drawing.Size(115, 21)
        Me.ComboPatterns.TabIndex = 11
        '
        'loadpattern
        '
        Me.loadpattern.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.loadpattern.Location = New System.Drawing.Point(480, 240)
        Me.loadpattern.Name = "loadpattern"
        Me.loadpattern.Size = New System.Drawing.Size(159, 29)
        Me.loadpattern.TabIndex = 12
        Me.loadpattern.Text = "Import pattern..."
        '
        'mapa
        '
        Me.mapa.Location = New System.Drawing.Point(12, 12)
        Me.mapa.Name = "mapa"
        Me.mapa.Size = New System.Drawing.Size(448, 448)
        Me.mapa.TabIndex = 63
        Me.mapa.TabStop = False
        '
        'LoadFlowerMap
        '
        Me.LoadFlowerMap.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LoadFlowerMap.Location = New System.Drawing.Point(12, 467)
        Me.LoadFlowerMap.Name = "LoadFlowerMap"
        Me.LoadFlowerMap.Size = New System.Drawing.Size(145, 30)
        Me.LoadFlowerMap.TabIndex = 1
        Me.LoadFlowerMap.Text = "Load map..."
        '
        'SaveFlowerMap
        '
        Me.SaveFlowerMap.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SaveFlowerMap.Location = New System.Drawing.Point(163, 467)
        Me.SaveFlowerMap.Name = "SaveFlowerMap"
        Me.SaveFlowerMap.Size = New System.Drawing.Size(145, 30)
        Me.SaveFlowerMap.TabIndex = 2
        Me.SaveFlowerMap.Text = "Save map..."
        '
        'SaveSAV
        '
        Me.SaveSAV.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SaveSAV.Location = New System.Drawing.Point(315, 467)
        Me.SaveSAV.Name = "SaveSAV"
        Me.SaveSAV.Size = New System.Drawing.Size(145, 59)
        Me.SaveSAV.TabIndex = 3
        Me.SaveSAV.Text = "SAVE CHANGES"
        '
        'TanComboBox
        '
        Me.TanComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TanComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TanComboBox.FormattingEnabled = True
        Me.TanComboBox.Items.AddRange(New Object() {"no tan", "light tan", "tan", "dark tan"})
        Me.TanComboBox.Location = New System.Drawing.Point(574, 102)
        Me.TanComboBox.Name = "TanComboBox"
        Me.TanComboBox.Size = New System.Drawing.Size(65, 21)
        Me.TanComboBox.TabIndex = 9
        '
        'HairColorComboBox
        '
        Me.HairColorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HairColorComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HairColorComboBox.FormattingEnabled = True
        Me.HairColorComboBox.Items.AddRange(New Object() {"dark brown", "light brown", "orange", "blue", "yellow", "green", "pink", "white"})
        Me.HairColorComboBox.Location = New System.Drawing.Point(480, 102)
        Me.HairColorComboBox.Name = "HairColorComboBox"
        Me.HairColorComboBox.Size = New System.Drawing.Size(88, 21)
        Me.HairColorComboBox.TabIndex = 8
        '
        'HairStyleComboBox
        '
        Me.HairStyleComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HairStyleComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HairStyleComboBox.FormattingEnabled = True
        Me.HairStyleComboBox.Items.AddRange(New Object() {"(boy) regular", "(boy) cowlick", "(boy) cover eye", "(boy) spikey", "(boy) coiff", "(boy) one spike", "(boy) bowl cut, 2 lines", "(boy) bowl cut, moe", "(girl) regular", "(girl) ears long", "(girl) pig tails", "(girl) triangle spikes", "(girl) pony tail", "(girl) pony stub", "(girl) ears short", "(girl) curls"})
        Me.HairStyleComboBox.Location = New System.Drawing.Point(480, 75)
        Me.HairStyleComboBox.Name = "HairStyleComboBox"
        Me.HairStyleComboBox.Size = New System.Drawing.Size(159, 21)
        Me.HairStyleComboBox.TabIndex = 7
        '
        'FaceComboBox
        '
        Me.FaceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FaceComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FaceComboBox.FormattingEnabled = True
        Me.FaceComboBox.Items.AddRange(New Object() {"(boy) brown eyes, mascara", "(boy) brows", "(boy) blue eyes, lids", "(boy) blue small pupil, brows", "(boy) normal brown eyes", "(boy) arch eyes", "(boy) cheeky", "(boy) small pupils, no brows", "(girl) anime eyes", "(girl) oval eyelash", "(girl) cheeky", "(girl) blue eyes, lids", "(girl) mascara", "(girl) arch eyes, lash", "(girl) standard", "(girl) mascara, brows"})
        Me.FaceComboBox.Location = New System.Drawing.Point(480, 48)
        Me.FaceComboBox.Name = "FaceComboBox"
        Me.FaceComboBox.Size = New System.Drawing.Size(159, 21)
        Me.FaceComboBox.TabIndex = 6
        '
        'ComboPlayer
        '
        Me.ComboPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPlayer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboPlayer.FormattingEnabled = True
        Me.ComboPlayer.Items.AddRange(New Object() {"<empty>", "<empty>", "<empty>", "<empty>"})
        Me.ComboPlayer.Location = New System.Drawing.Point(524, 12)
        Me.ComboPlayer.Name = "ComboPlayer"
        Me.ComboPlayer.Size = New System.Drawing.Size(115, 21)
        Me.ComboPlayer.TabIndex = 5
        '
        'ComboNeighbor
        '
        Me.ComboNeighbor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNeighbor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboNeighbor.FormattingEnabled = True
        Me.ComboNeighbor.Items.AddRange(New Object() {"<empty>", "<empty>", "<empty>", "<empty>", "<empty>", "<empty>", "<empty>", "<empty>"})
        Me.ComboNeighbor.Location = New System.Drawing.Point(544, 396)
        Me.ComboNeighbor.Name = "ComboNeighbor"
        Me.ComboNeighbor.Size = New System.Drawing.Size(95, 21)
        Me.ComboNeighbor.TabIndex = 15
        '
        'DeleteNeighbor
        '
        Me.DeleteNeighbor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DeleteNeighbor.Location = New System.Drawing.Point(480, 467)
        Me.DeleteNeighbor.Name = "DeleteNeighbor"
        Me.DeleteNeighbor.Size = New System.Drawing.Size(159, 30)
        Me.DeleteNeighbor.TabIndex = 17
        Me.DeleteNeighbor.Text = "Delete neighbor"
        '
        'InfoNeighbor
        '
        Me.InfoNeighbor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.InfoNeighbor.Location = New System.Drawing.Point(480, 431)
        Me.InfoNeighbor.Name = "InfoNeighbor"
        Me.InfoNeighbor.Size = New System.Drawing.Size(159, 30)
        Me.InfoNeighbor.TabIndex = 16
        Me.InfoNeighbor.Text = "Friends"
        '
        'LabelPlayer
        '
        Me.LabelPlayer.Location = New System.Drawing.Point(477, 12)
        Me.LabelPlayer.Name = "LabelPlayer"
        Me.LabelPlayer.Size = New System.Drawing.Size(45, 21)
        Me.LabelPlayer.TabIndex = 4
        Me.LabelPlayer.Text = "Player:"
        Me.LabelPlayer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Copyright
        '
        Me.Copyright.Location = New System.Drawing.Point(12, 502)
        Me.Copyright.Name = "Copyright"
        Me.Copyright.Size = New System.Drawing.Size(296, 24)
        Me.Copyright.TabIndex = 77
        Me.Copyright.Text = "AC:WW Maxmap Editor v1.1 by Bradatro Fenviria"
        Me.Copyright.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelPattern
        '
        Me.LabelPattern.Location = New System.Drawing.Point(477, 141)
        Me.LabelPattern.Name = "LabelPattern"
        Me.LabelPattern.Size = New System.Drawing.Size(45, 21)
        Me.LabelPattern.TabIndex = 10
        Me.LabelPattern.Text = "Pattern:"
        Me.LabelPattern.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PicturePattern
        '
        Me.PicturePattern.Location = New System.Drawing.Point(527, 169)
        Me.PicturePattern.Name = "PicturePattern"
        Me.PicturePattern.Size = New System.Drawing.Size(64, 64)
        Me.PicturePattern.TabIndex = 79
        Me.PicturePattern.TabStop = False
        '
        'LabelNeighbor
        '
        Me.LabelNeighbor.Location = New System.Drawing.Point(480, 396)
        Me.LabelNeighbor.Name = "LabelNeighbor"
        Me.LabelNeighbor.Size = New System.Drawing.Size(58, 21)
        Me.LabelNeighbor.TabIndex = 14
        Me.LabelNeighbor.Text = "Neighbors:"
        Me.LabelNeighbor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PantallaPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(657, 532)
        Me.Controls.Add(Me.LabelNeighbor)
        Me.Controls.Add(Me.PicturePattern)
        Me.Controls.Add(Me.LabelPattern)
        Me.Controls.Add(Me.Copyright)
        Me.Controls.Add(Me.LabelPlayer)
        Me.Controls.Add(Me.savepattern)
        Me.Controls.Add(Me.loadpattern)
        Me.Controls.Add(Me.InfoNeighbor)
        Me.Controls.Add(Me.DeleteNeighbor)
        Me.Controls.Add(Me.ComboPatterns)
        Me.Controls.Add(Me.ComboNeighbor)
        Me.Controls.Add(Me.TanComboBox)
        Me.Controls.Add(Me.HairColorComboBox)
        Me.Controls.Add(Me.HairStyleComboBox)
        Me.Controls.Add(Me.FaceComboBox)
        Me.Controls.Add(Me.ComboPlayer)
        Me.Controls.Add(Me.SaveFlowerMap)
        Me.Controls.Add(Me.mapa)
        Me.Controls.Add(Me.LoadFlowerMap)
        Me.Controls.Add(Me.SaveSAV)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PantallaPrincipal"
        Me.Text = "AC:WW Maxmap Editor v1.1"
        CType(Me.mapa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicturePattern, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents savepattern As System.Windows.Forms.Button
    Friend WithEvents ComboPatterns As System.Windows.Forms.ComboBox
    Friend WithEvents loadpattern As System.Windows.Forms.Button
    Friend WithEvents LoadFlowerMap As System.Windows.Forms.Button
    Friend WithEvents SaveFlowerMap As System.Windows.Forms.Button
    Friend WithEvents SaveSAV As System.Windows.Forms.Button
    Friend WithEvents mapa As System.Windows.Forms.PictureBox
    Friend WithEvents TanComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HairColorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HairStyleComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FaceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ComboPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNeighbor As System.Windows.Forms.ComboBox
    Friend WithEvents DeleteNeighbor As System.Windows.Forms.Button
    Friend WithEvents InfoNeighbor As System.Windows.Forms.Button
    Friend WithEvents LabelPlayer As System.Windows.Forms.Label
    Friend WithEvents Copyright As System.Windows.Forms.Label
    Friend WithEvents LabelPattern As System.Windows.Forms.Label
    Friend WithEvents PicturePattern As System.Windows.Forms.PictureBox
    Friend WithEvents LabelNeighbor As System.Windows.Forms.Label

End Class
