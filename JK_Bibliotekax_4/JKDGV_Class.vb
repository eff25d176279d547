''' <summary>
''' Grid controller: shows a list in a DataGridView, a tick column first and one column per public
''' property (of simple type) of the list's items; the items' GUID is kept in a hidden column. It
''' ticks a row on a click in the tick column, enables the controls given to
''' Dodaj_Control_Do_EnabledAfterCheck while a row is ticked, and filters the rows by the text columns
''' with the filter box and buttons it is given. The rows are the grid's own, not bound to a data
''' source (Mono leaves rows added to a bound table blank).
''' </summary>
Public Class JKDGV_Class

    Private Const Kolumna_Zaznacz As String = "Zaznacz"
    Private Const Kolumna_GUID As String = "GUID"

    Private ReadOnly _DGV As DataGridView
    Private ReadOnly _Kolumny As Kolumny_Class
    Private ReadOnly _CheckBox_EditOnGrid As CheckBox
    Private ReadOnly _TextBox_Filtr As TextBox
    Private ReadOnly _CheckBox_AutoSzukanie As CheckBox
    Private ReadOnly _Wlasciwosci As Reflection.PropertyInfo()
    Private ReadOnly _EnabledAfterCheck As New List(Of Control)
    Private ReadOnly _WierszSumowania As New Label With {.Dock = DockStyle.Bottom, .Height = 18, .BackColor = Color.LightYellow}
    Private _Lista As IEnumerable

    Public Sub New(DGV As DataGridView, Kolumny As Kolumny_Class, CheckBox_EditOnGrid As CheckBox,
                   Button_Filtruj As Button, Button_FiltrujKasuj As Button, TextBox_Filtr As TextBox,
                   CheckBox_AutoSzukanie As CheckBox, Button_Odswiez As Button,
                   Optional Parametr_09 As Object = Nothing, Optional Parametr_10 As Object = Nothing, Optional Parametr_11 As Object = Nothing,
                   Optional Parametr_12 As Object = Nothing, Optional Parametr_13 As Object = Nothing, Optional Parametr_14 As Object = Nothing,
                   Optional Parametr_15 As Object = Nothing, Optional Parametr_16 As Object = Nothing, Optional Parametr_17 As Object = Nothing,
                   Optional Parametr_18 As Object = Nothing, Optional Parametr_19 As Object = Nothing, Optional Parametr_20 As Object = Nothing,
                   Optional Parametr_21 As Object = Nothing, Optional Parametr_22 As Object = Nothing,
                   Optional Lista As IEnumerable = Nothing)
        _DGV = DGV : _Kolumny = Kolumny : _CheckBox_EditOnGrid = CheckBox_EditOnGrid
        _TextBox_Filtr = TextBox_Filtr : _CheckBox_AutoSzukanie = CheckBox_AutoSzukanie : _Lista = Lista
        _DGV.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = Kolumna_Zaznacz, .HeaderText = Kolumna_Zaznacz})
        _Wlasciwosci = Lista.GetType.GetGenericArguments()(0).GetProperties.Where(
            Function(w) w.PropertyType.IsPrimitive OrElse w.PropertyType Is GetType(String) OrElse w.PropertyType Is GetType(Decimal) OrElse w.PropertyType Is GetType(Date)).ToArray
        For Each w In _Wlasciwosci
            _DGV.Columns.Add(New DataGridViewTextBoxColumn With {.Name = w.Name, .HeaderText = w.Name, .ValueType = w.PropertyType})
        Next
        _DGV.Columns.Add(New DataGridViewTextBoxColumn With {.Name = Kolumna_GUID, .Visible = False})
        _DGV.RowTemplate.Height = Math.Max(_DGV.RowTemplate.Height, _DGV.Font.Height + 9)
        _DGV.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        _DGV.Controls.Add(_WierszSumowania)
        AddHandler _DGV.CellClick, AddressOf DGV_CellClick
        AddHandler Button_Filtruj.Click, Sub() Filtruj()
        AddHandler Button_FiltrujKasuj.Click, Sub()
                                                  _TextBox_Filtr.Text = ""
                                                  Filtruj()
                                              End Sub
        AddHandler _TextBox_Filtr.TextChanged, Sub() If _CheckBox_AutoSzukanie.Checked Then Filtruj()
        AddHandler Button_Odswiez.Click, Sub() Odswiez_DGV(False)
    End Sub

    ''' <summary>Shows the list again (a new one when given); ticks go, or stay with Kasuj_Zaznaczenia False.</summary>
    Public Sub Odswiez_DGV(Kasuj_Zaznaczenia As Boolean, Optional Lista As IEnumerable = Nothing)
        If Lista IsNot Nothing Then _Lista = Lista
        Dim zaznaczone = If(Kasuj_Zaznaczenia, New List(Of String), GetChecked_Dictionary.Values.Select(Function(w) w.Column_Guid_Value).ToList)
        _DGV.Rows.Clear()
        For Each element In _Lista
            Dim guid = CStr(CallByName(element, Kolumna_GUID, CallType.Get))
            _DGV.Rows.Add(New Object() {zaznaczone.Contains(guid)}.Concat(_Wlasciwosci.Select(Function(w) w.GetValue(element))).Concat({guid}).ToArray)
        Next
        _WierszSumowania.Text = "Razem: " & String.Join("   ", _Wlasciwosci.Where(Function(w) w.PropertyType Is GetType(Decimal)).Select(
            Function(w) w.Name & " = " & _DGV.Rows.Cast(Of DataGridViewRow).Sum(Function(r) CDec(r.Cells(w.Name).Value)).ToString("N2")))
        Filtruj()
        Ustaw_EnabledAfterCheck()
    End Sub

    ''' <summary>The ticked rows by their index, each with its item's GUID.</summary>
    Public Function GetChecked_Dictionary() As Dictionary(Of Integer, JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class)
        Return _DGV.Rows.Cast(Of DataGridViewRow).Where(Function(r) CBool(r.Cells(Kolumna_Zaznacz).Value)).ToDictionary(
            Function(r) r.Index, Function(r) New JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class With {.Column_Guid_Value = r.Cells(Kolumna_GUID).Value})
    End Function

    ''' <summary>The control is enabled while at least one row is ticked.</summary>
    Public Sub Dodaj_Control_Do_EnabledAfterCheck(Kontrolka As Control)
        _EnabledAfterCheck.Add(Kontrolka)
        Ustaw_EnabledAfterCheck()
    End Sub

    ''' <summary>Leaves the grid read-only (ticks are set by the click handler) and hides the switch for editing on it.</summary>
    Public Sub Ukryj_Menu_Tylko_Odczyt_Danych()
        _CheckBox_EditOnGrid.Visible = False
        _DGV.ReadOnly = True
    End Sub

    Public Sub WierszSumowania_Ukryj()
        _WierszSumowania.Visible = False
    End Sub

    Private Sub DGV_CellClick(sender As Object, e As DataGridViewCellEventArgs)
        If e.ColumnIndex <> 0 OrElse e.RowIndex < 0 Then Return
        Dim komorka = _DGV.Rows(e.RowIndex).Cells(Kolumna_Zaznacz)
        komorka.Value = Not CBool(komorka.Value)
        Ustaw_EnabledAfterCheck()
    End Sub

    Private Sub Ustaw_EnabledAfterCheck()
        Dim jest = GetChecked_Dictionary.Count > 0
        For Each kontrolka In _EnabledAfterCheck
            kontrolka.Enabled = jest
        Next
    End Sub

    ''' <summary>Shows only the rows whose text columns (Tekst) contain the filter's text.</summary>
    Private Sub Filtruj()
        Dim tekst = _TextBox_Filtr.Text.Trim
        Dim kolumny = _Kolumny.Typy.Where(Function(k) k.Value = Kolumny_Class.Kolumna_Class.SQL_DataColumn_Typ_Danych_Enum.Tekst).Select(Function(k) k.Key).ToList
        _DGV.CurrentCell = Nothing
        For Each wiersz As DataGridViewRow In _DGV.Rows
            wiersz.Visible = tekst = "" OrElse kolumny.Any(Function(k) CStr(wiersz.Cells(k).Value).IndexOf(tekst, StringComparison.CurrentCultureIgnoreCase) >= 0)
        Next
    End Sub

    ''' <summary>Settings of the grid's columns.</summary>
    Public Class Kolumny_Class

        ''' <summary>The data type given to each column by name.</summary>
        Public ReadOnly Typy As New Dictionary(Of String, Kolumna_Class.SQL_DataColumn_Typ_Danych_Enum)

        ''' <summary>Sets a column's header, width, editing, visibility and data type; a name the grid lacks is left alone.</summary>
        Public Sub Zmien_Parametry_Kolumny(DGV As DataGridView, NazwaKolumny As String,
                                           Optional Naglowek As String = Nothing, Optional Szerokosc As Integer = -1,
                                           Optional Edytowalna As Boolean = False, Optional Widoczna As Boolean = True,
                                           Optional Format As String = Nothing, Optional Wyrownanie As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet,
                                           Optional Kolejnosc As Integer = -1, Optional Kolor As Object = Nothing, Optional Czcionka As Font = Nothing,
                                           Optional Typ_Danych As Kolumna_Class.SQL_DataColumn_Typ_Danych_Enum = Kolumna_Class.SQL_DataColumn_Typ_Danych_Enum.Inny)
            Dim kolumna = DGV.Columns(NazwaKolumny)
            If kolumna Is Nothing Then Return
            Typy(NazwaKolumny) = Typ_Danych
            If Naglowek IsNot Nothing Then kolumna.HeaderText = Naglowek
            If Szerokosc > 0 Then kolumna.Width = Szerokosc
            kolumna.ReadOnly = Not Edytowalna
            kolumna.Visible = Widoczna
        End Sub

        Public Class Kolumna_Class
            Public Enum SQL_DataColumn_Typ_Danych_Enum
                Inny
                Tekst
            End Enum
        End Class
    End Class

    Public Class JK_Dictionary_DataGridViewRow
        Public Class DataGridViewRow_DataRow_Class
            Public Column_Guid_Value As String
        End Class
    End Class
End Class
