<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form31
    Inherits JK_Bibliotekax_4.Form_Pusta

    'Formularz przesłania metodę dispose, aby wyczyścić listę składników.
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

    'Wymagane przez Projektanta formularzy systemu Windows
    Private components As System.ComponentModel.IContainer

    'UWAGA: następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Możesz to modyfikować, używając Projektanta formularzy systemu Windows.  
    'Nie należy modyfikować za pomocą edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form31))
        Me.Button_Zapisz = New System.Windows.Forms.Button()
        Me.Button_Odswiez = New System.Windows.Forms.Button()
        Me.Button_Towary_FiltrujKasuj = New System.Windows.Forms.Button()
        Me.Button_Towary_Filtruj = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.DGV_Pozycje = New System.Windows.Forms.DataGridView()
        Me.CheckBox_EditOnGrid = New System.Windows.Forms.CheckBox()
        Me.Button_Wczytaj = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_TypPliku = New System.Windows.Forms.ComboBox()
        CType(Me.DGV_Pozycje, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_Form_Opcje
        '
        Me._Form_Opcje.Location = New System.Drawing.Point(26, 26)
        '
        'Button_Zapisz
        '
        Me.Button_Zapisz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Zapisz.BackgroundImage = CType(resources.GetObject("Button_Zapisz.BackgroundImage"), System.Drawing.Image)
        Me.Button_Zapisz.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Zapisz.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Zapisz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Zapisz.Image = CType(resources.GetObject("Button_Zapisz.Image"), System.Drawing.Image)
        Me.Button_Zapisz.Location = New System.Drawing.Point(829, 39)
        Me.Button_Zapisz.Name = "Button_Zapisz"
        Me.Button_Zapisz.Size = New System.Drawing.Size(192, 47)
        Me.Button_Zapisz.TabIndex = 113
        Me.Button_Zapisz.Text = "Generuj dokumenty"
        Me.Button_Zapisz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Zapisz.UseVisualStyleBackColor = True
        '
        'Button_Odswiez
        '
        Me.Button_Odswiez.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Odswiez.BackgroundImage = CType(resources.GetObject("Button_Odswiez.BackgroundImage"), System.Drawing.Image)
        Me.Button_Odswiez.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Odswiez.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Odswiez.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Odswiez.Image = CType(resources.GetObject("Button_Odswiez.Image"), System.Drawing.Image)
        Me.Button_Odswiez.Location = New System.Drawing.Point(12, 499)
        Me.Button_Odswiez.Name = "Button_Odswiez"
        Me.Button_Odswiez.Size = New System.Drawing.Size(35, 22)
        Me.Button_Odswiez.TabIndex = 128
        Me.Button_Odswiez.UseVisualStyleBackColor = True
        '
        'Button_Towary_FiltrujKasuj
        '
        Me.Button_Towary_FiltrujKasuj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Towary_FiltrujKasuj.BackgroundImage = CType(resources.GetObject("Button_Towary_FiltrujKasuj.BackgroundImage"), System.Drawing.Image)
        Me.Button_Towary_FiltrujKasuj.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Towary_FiltrujKasuj.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Towary_FiltrujKasuj.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Towary_FiltrujKasuj.Image = CType(resources.GetObject("Button_Towary_FiltrujKasuj.Image"), System.Drawing.Image)
        Me.Button_Towary_FiltrujKasuj.Location = New System.Drawing.Point(986, 499)
        Me.Button_Towary_FiltrujKasuj.Name = "Button_Towary_FiltrujKasuj"
        Me.Button_Towary_FiltrujKasuj.Size = New System.Drawing.Size(35, 22)
        Me.Button_Towary_FiltrujKasuj.TabIndex = 127
        Me.Button_Towary_FiltrujKasuj.UseVisualStyleBackColor = True
        '
        'Button_Towary_Filtruj
        '
        Me.Button_Towary_Filtruj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Towary_Filtruj.BackgroundImage = CType(resources.GetObject("Button_Towary_Filtruj.BackgroundImage"), System.Drawing.Image)
        Me.Button_Towary_Filtruj.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Towary_Filtruj.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Towary_Filtruj.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Towary_Filtruj.Image = CType(resources.GetObject("Button_Towary_Filtruj.Image"), System.Drawing.Image)
        Me.Button_Towary_Filtruj.Location = New System.Drawing.Point(945, 499)
        Me.Button_Towary_Filtruj.Name = "Button_Towary_Filtruj"
        Me.Button_Towary_Filtruj.Size = New System.Drawing.Size(35, 22)
        Me.Button_Towary_Filtruj.TabIndex = 126
        Me.Button_Towary_Filtruj.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2.Location = New System.Drawing.Point(53, 500)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(886, 20)
        Me.TextBox2.TabIndex = 125
        '
        'DGV_Pozycje
        '
        Me.DGV_Pozycje.AllowUserToAddRows = False
        Me.DGV_Pozycje.AllowUserToDeleteRows = False
        Me.DGV_Pozycje.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_Pozycje.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Pozycje.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGV_Pozycje.Location = New System.Drawing.Point(12, 92)
        Me.DGV_Pozycje.Name = "DGV_Pozycje"
        Me.DGV_Pozycje.RowHeadersVisible = False
        Me.DGV_Pozycje.RowTemplate.Height = 16
        Me.DGV_Pozycje.Size = New System.Drawing.Size(1009, 404)
        Me.DGV_Pozycje.TabIndex = 129
        '
        'CheckBox_EditOnGrid
        '
        Me.CheckBox_EditOnGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_EditOnGrid.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox_EditOnGrid.AutoSize = True
        Me.CheckBox_EditOnGrid.BackgroundImage = CType(resources.GetObject("CheckBox_EditOnGrid.BackgroundImage"), System.Drawing.Image)
        Me.CheckBox_EditOnGrid.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CheckBox_EditOnGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBox_EditOnGrid.Location = New System.Drawing.Point(315, 499)
        Me.CheckBox_EditOnGrid.Name = "CheckBox_EditOnGrid"
        Me.CheckBox_EditOnGrid.Size = New System.Drawing.Size(90, 23)
        Me.CheckBox_EditOnGrid.TabIndex = 144
        Me.CheckBox_EditOnGrid.Text = "Edycja na liście"
        Me.CheckBox_EditOnGrid.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CheckBox_EditOnGrid.UseVisualStyleBackColor = True
        Me.CheckBox_EditOnGrid.Visible = False
        '
        'Button_Wczytaj
        '
        Me.Button_Wczytaj.BackgroundImage = CType(resources.GetObject("Button_Wczytaj.BackgroundImage"), System.Drawing.Image)
        Me.Button_Wczytaj.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Wczytaj.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Wczytaj.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Wczytaj.Image = CType(resources.GetObject("Button_Wczytaj.Image"), System.Drawing.Image)
        Me.Button_Wczytaj.Location = New System.Drawing.Point(463, 37)
        Me.Button_Wczytaj.Name = "Button_Wczytaj"
        Me.Button_Wczytaj.Size = New System.Drawing.Size(192, 47)
        Me.Button_Wczytaj.TabIndex = 145
        Me.Button_Wczytaj.Text = "Otwórz plik"
        Me.Button_Wczytaj.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Wczytaj.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Wczytaj.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(12, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 146
        Me.Label2.Text = "Format pliku"
        '
        'ComboBox_TypPliku
        '
        Me.ComboBox_TypPliku.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_TypPliku.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_TypPliku.FormattingEnabled = True
        Me.ComboBox_TypPliku.Location = New System.Drawing.Point(12, 53)
        Me.ComboBox_TypPliku.Name = "ComboBox_TypPliku"
        Me.ComboBox_TypPliku.Size = New System.Drawing.Size(445, 21)
        Me.ComboBox_TypPliku.TabIndex = 147
        '
        'Form31
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1033, 560)
        Me.Controls.Add(Me.CheckBox_EditOnGrid)
        Me.Controls.Add(Me.Button_Zapisz)
        Me.Controls.Add(Me.Button_Wczytaj)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox_TypPliku)
        Me.Controls.Add(Me.Button_Odswiez)
        Me.Controls.Add(Me.DGV_Pozycje)
        Me.Controls.Add(Me.Button_Towary_FiltrujKasuj)
        Me.Controls.Add(Me.Button_Towary_Filtruj)
        Me.Controls.Add(Me.TextBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1047, 574)
        Me.Name = "Form31"
        Me.Text = "JK_Import_Czynszow"
        Me.Controls.SetChildIndex(Me.TextBox2, 0)
        Me.Controls.SetChildIndex(Me.Button_Towary_Filtruj, 0)
        Me.Controls.SetChildIndex(Me.Button_Towary_FiltrujKasuj, 0)
        Me.Controls.SetChildIndex(Me.DGV_Pozycje, 0)
        Me.Controls.SetChildIndex(Me.Button_Odswiez, 0)
        Me.Controls.SetChildIndex(Me.ComboBox_TypPliku, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Button_Wczytaj, 0)
        Me.Controls.SetChildIndex(Me.Button_Zapisz, 0)
        Me.Controls.SetChildIndex(Me.CheckBox_EditOnGrid, 0)
        CType(Me.DGV_Pozycje, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Zapisz As Button
    Friend WithEvents DGV_Pozycje As DataGridView
    Public WithEvents Button_Odswiez As Button
    Public WithEvents Button_Towary_FiltrujKasuj As Button
    Public WithEvents Button_Towary_Filtruj As Button
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents CheckBox_EditOnGrid As CheckBox
    Public WithEvents Button_Wczytaj As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox_TypPliku As ComboBox
End Class
