' The program's jobs (shared/JOBS.md) through Form1 and JK_Santander_KB as the program joins them,
' then the rules that the import rests on. Needs the database of stubs/setup.sh and a display.
Public Class Zadania
    ''' <summary>
    ''' The account that the import is expected to match to contractor ID 2 of type 1, as asserted
    ''' in the posting tests below.
    ''' </summary>
    Private Const Kontrahent As String = "61 1090 1014 0000 0712 1981 2874"
    ''' <summary>
    ''' Computed once per test class load, so every foreign number written in one run starts with
    ''' the same tick count, and LIKE patterns built from it pick out only this run's entries among
    ''' those left by earlier runs in the same database.
    ''' </summary>
    Private Shared ReadOnly Przebieg As String = Now.Ticks & "/"

    ''' <summary>A table as the workbook load gives it: T, date, amount, account, name, number, description.</summary>
    Private Shared Function Wyciag(Numer As String, ParamArray Wiersze()() As Object) As DataTable
        Dim T As New DataTable
        For Each Kolumna In {"T", "Data księgowania", "Kwota w walucie", "Rachunek", "Kontrahent", "Numer", "Opis transakcji"}
            T.Columns.Add(Kolumna, GetType(Object))
        Next
        For i = 0 To Wiersze.Length - 1
            ' Each row supplies the first five columns and gets two more appended: for Numer "R1",
            ' row 0 becomes "<ticks>/R1/0" with the description "opis 0".
            T.Rows.Add(Wiersze(i).Concat({Przebieg & Numer & "/" & i, "opis " & i}).ToArray)
        Next
        Return T
    End Function

    ''' <summary>The entries posted with foreign numbers LIKE Wzor, in the order posted.</summary>
    Private Shared Function Zapisy(Wzor As String) As DataRow()
        Dim Ustawienia = ConfigurationManager.ConnectionStrings("Optima")
        Using Polaczenie = Common.DbProviderFactories.GetFactory(Ustawienia.ProviderName).CreateConnection, Polecenie = Polaczenie.CreateCommand
            Polaczenie.ConnectionString = Ustawienia.ConnectionString
            Polaczenie.Open()
            ' The pattern goes in as a parameter, so "%" and "_" act as LIKE wildcards: "W_"
            ' matches W1 to W5 from any run.
            Polecenie.CommandText = "SELECT * FROM CDN.BnkZapisy WHERE BZp_NumerObcy LIKE @n ORDER BY BZp_BZpID"
            Dim P = Polecenie.CreateParameter
            P.ParameterName = "n"
            P.Value = Wzor
            Polecenie.Parameters.Add(P)
            Dim Wynik As New DataTable
            Wynik.Load(Polecenie.ExecuteReader)
            ' The DataTable is disconnected, so its rows stay usable after the connection is
            ' disposed.
            Return Wynik.Select()
        End Using
    End Function

    Private Shared Function Importuj(Numer As String, ParamArray Wiersze()() As Object) As DataRow()
        Using F As New Form1
            ' The arguments only fill the ParamArray, which the shown login function does not
            ' read; the operator, password and company come from App.config.
            Assert.True(JK_CDN_LogowanieAutomatyczne("KB", Nothing))
            _DataTable = Wyciag(Numer, Wiersze)
            ' The import runs while F is still open, and F is disposed before the entries are read
            ' back.
            JK_KB_z_XLS_1_Dodaj_ZapisKB_XLS("PKO", 1)
        End Using
        ' The "/" after Numer keeps "R1/%" from matching entries of "R10".
        Return Zapisy(Przebieg & Numer & "/%")
    End Function

    Private Shared Function Status() As String
        ' Single needs exactly one status window; Form_Status_Dodaj_Opis reuses its window until
        ' disposed, so the text holds every line written so far in the process, not only this
        ' test's.
        Return Application.OpenForms.OfType(Of Form_Status).Single.Opis.Text
    End Function

    <Fact>
    Sub Start_wczytuje_aktywne_rejestry_i_ich_raporty()
        ' Under the test runner there is no entry assembly, so Application.ProductName names the
        ' library that asks.
        Dim Klucz = "HKEY_CURRENT_USER\Software\" & GetType(Form_Pusta).Assembly.GetName.Name
        Microsoft.Win32.Registry.SetValue(Klucz, "Parametry2", "")
        Using F As New Form1
            F.Show()
            Assert.Equal({"[KASA] Kasa gotówkowa", "[PKO] Rachunek bieżący"}, From W As DataRowView In F.ComboBox_Rejestr.Items Select W("BRa_Akronim"))
            Assert.Equal(0, F.ComboBox_Rejestr.SelectedIndex)
            Assert.Equal({"RK/1/2026/KASA"}, From W As DataRowView In F.ComboBox_Raport.Items Select W("BRp_NumerPelny"))
            Assert.False(F.Button_Zapisz.Enabled)
            ' Form_Pusta creates both strips hidden, so the form must show them itself.
            Assert.True(F.SS_Gorny.Visible And F.SS_Dolny.Visible)
        End Using
        Assert.NotEmpty(Microsoft.Win32.Registry.GetValue(Klucz, "Parametry2", ""))
    End Sub

    <Fact>
    Sub Inny_rejestr_wczytuje_swoje_raporty()
        Using F As New Form1
            F.Show()
            ' Changing the register's index is expected to reload the report combo for that
            ' register.
            F.ComboBox_Rejestr.SelectedIndex = 1
            Assert.Equal({"RKB/1/2026/PKO", "RKB/2/2026/PKO"}, From W As DataRowView In F.ComboBox_Raport.Items Select W("BRp_NumerPelny"))
        End Using
    End Sub

    <Fact>
    Sub Rozpocznij_import_ksieguje_wiersze_w_wybranym_raporcie()
        ' The default instance is used and left open, so the later test that takes it gets this
        ' same form.
        Dim F = JK_Import_KB_z_XLS_emSzmal.My.MyProject.Forms.Form1
        F.Show()
        F.ComboBox_Rejestr.SelectedIndex = 1
        F.ComboBox_Raport.SelectedIndex = 1
        _DataTable = Wyciag("Z4", {"Wpłata", "2026-12-01", "100.50", Kontrahent, "Alfa"})
        ' The button is enabled by hand because _DataTable is set directly instead of through a
        ' file load.
        F.Button_Zapisz.Enabled = True
        F.Button_Zapisz.PerformClick()
        Dim Z = Zapisy(Przebieg & "Z4/%").Single
        ' Index 1 in both combos stands for register ID 1 and report ID 2 in the test database;
        ' "Wpłata" gives definition ID 1.
        Assert.Equal({1, 2, 1, 1, 2}, {Z("BZp_BRaID"), Z("BZp_BRpID"), Z("BZp_DDfID"), Z("BZp_PodmiotTyp"), Z("BZp_PodmiotID")})
        ' The decimal 100.50 prints as "100,50" only in a culture whose decimal separator is a
        ' comma.
        Assert.Equal({"opis 0", "100,50", "2026-12-01"}, {Z("BZp_Opis"), Z("BZp_Kwota").ToString, CDate(Z("BZp_DataDok")).ToString("yyyy-MM-dd")})
        ' The stub's Save builds the full number as the definition's symbol, "/", and the next
        ' number for that definition.
        Assert.Matches("^KP/\d+$", Z("BZp_NumerPelny"))
        Assert.False(F.Button_Zapisz.Enabled)
    End Sub

    Private Shared ReadOnly Katalog As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "jk-xls")).FullName

    ''' <summary>Clicks "Otwórz plik XLS", answers the file dialog with a copy of tests/xls/Plik in Katalog, and closes the message window; returns its text.</summary>
    Private Shared Function Otworz(F As Form1, Plik As String) As String
        ' Copying with overwrite lets runs repeat; the file dialog is then given the copy's full
        ' path.
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "xls", Plik), IO.Path.Combine(Katalog, Plik), True)
        Dim Komunikat As String = Nothing
        ' The Tick handler runs inside the modal message loops that PerformClick enters, which is
        ' how it answers dialogs while the click is still blocked.
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each Okno In Application.OpenForms.Cast(Of Form).ToList
                                   If TypeOf Okno Is Form_Komunikat Then
                                       Komunikat = Okno.Controls.OfType(Of Label).Single.Text
                                       ' Only the last message's text is kept; Nothing means no
                                       ' message window appeared.
                                       Okno.Close()
                                   ElseIf Okno.Text = "Open" Then
                                       ' The editable combo (DropDown style) is the one that takes
                                       ' a typed path.
                                       Okno.Controls.OfType(Of ComboBox).Single(Function(C) C.DropDownStyle = ComboBoxStyle.DropDown).Text = IO.Path.Combine(Katalog, Plik)
                                       Okno.Controls.OfType(Of Button).Single(Function(B) B.Text = "Open").PerformClick()
                                   End If
                               Next
                           End Sub
        T.Start()
        F.Button_Wczytaj_XLS.PerformClick()
        T.Dispose()
        Return Komunikat
    End Function

    <Fact>
    Sub Otworz_plik_XLS_wczytuje_piec_wierszy_arkusza_po_dacie()
        Using F As New Form1
            F.Show()
            Assert.Null(Otworz(F, "wyciag.xlsx"))
            Assert.Equal({"W3", "W2", "W4", "W1", "W5"}, From W As DataRow In _DataTable.Rows Select W("Numer"))
            Assert.True(F.Button_Zapisz.Enabled)
            ' Loading must leave no schema.ini beside the copied file.
            Assert.False(IO.File.Exists(IO.Path.Combine(Katalog, "schema.ini")))
        End Using
    End Sub

    <Theory, InlineData("bez_arkusza.xlsx"), InlineData("naglowek.xlsx")>
    Sub Plik_bez_Arkusz1_lub_bez_wierszy_daje_blad(Plik As String)
        Using F As New Form1
            F.Show()
            ' Each file must raise a message and leave saving disabled.
            Assert.NotNull(Otworz(F, Plik))
            Assert.False(F.Button_Zapisz.Enabled)
        End Using
    End Sub

    <Fact>
    Sub Wczytany_plik_importuje_sie_z_okna()
        Dim F = JK_Import_KB_z_XLS_emSzmal.My.MyProject.Forms.Form1
        F.Show()
        ' "W_" ignores Przebieg and matches entries from every run, so only those after the Przed
        ' existing ones are compared.
        Dim Przed = Zapisy("W_").Length
        Assert.Null(Otworz(F, "wyciag.xlsx"))
        F.Button_Zapisz.PerformClick()
        ' Five rows are loaded, but W3, the first in loaded order, is expected not to be posted.
        Assert.Equal({"W2", "W4", "W1", "W5"}, Zapisy("W_").Skip(Przed).Select(Function(W) W("BZp_NumerObcy")))
    End Sub

    <Fact>
    Sub Kontrahent_i_pracownik_po_numerze_rachunku()
        ' The second account has dashes, and it is expected to match employee ID 2 (type 3), not a
        ' contractor.
        Dim Z = Importuj("R1", {"Wpłata", "2026-12-01", "1", Kontrahent, "Alfa"}, {"Wpłata", "2026-12-01", "2", "27-1140-2004-0000-3002-0135-5387", "Jan"})
        Assert.Equal({1, 2}, {Z(0)("BZp_PodmiotTyp"), Z(0)("BZp_PodmiotID")})
        Assert.Equal({3, 2}, {Z(1)("BZp_PodmiotTyp"), Z(1)("BZp_PodmiotID")})
    End Sub

    <Fact>
    Sub Nieznany_lub_pusty_rachunek_daje_NIEOKRESLONEGO_z_nazwa_w_trzech_czesciach()
        ' A 120-character name is expected to split into Nazwa1 (50), Nazwa2 (50) and Nazwa3 (20).
        Dim Nazwa = New String("a"c, 50) & New String("b"c, 50) & New String("c"c, 20)
        ' "00 1111" appears as 001111 in the status text, so spaces are dropped before lookup; an
        ' unmatched or DBNull account falls back to subject 1 of type 1, with empty Nazwa2 and
        ' Nazwa3 for short names.
        Dim Z = Importuj("R2", {"Wpłata", "2026-12-01", "1", "00 1111", Nazwa}, {"Wpłata", "2026-12-01", "2", DBNull.Value, "Krótka"})
        Assert.Equal({1, 1, Nazwa.Substring(0, 50), Nazwa.Substring(50, 50), Nazwa.Substring(100)}, {Z(0)("BZp_PodmiotTyp"), Z(0)("BZp_PodmiotID"), Z(0)("BZp_Nazwa1"), Z(0)("BZp_Nazwa2"), Z(0)("BZp_Nazwa3")})
        Assert.Equal({1, 1, "Krótka", "", ""}, {Z(1)("BZp_PodmiotTyp"), Z(1)("BZp_PodmiotID"), Z(1)("BZp_Nazwa1"), Z(1)("BZp_Nazwa2"), Z(1)("BZp_Nazwa3")})
        Assert.Contains("Brak kontrahenta z rachunkiem 001111, użyję kontrahenta !NIEOKREŚLONY!", Status)
        Assert.Contains("Pusty numeru rachunku", Status)
    End Sub

    <Fact>
    Sub Wplata_to_KP_a_reszta_KW_z_kwota_bez_znaku()
        ' " wpłata " still counts as a deposit despite its spaces and case, giving definition 1
        ' and direction 1; other types give definition 2 and direction -1, and -12.50 is stored as
        ' 12.5.
        Dim Z = Importuj("R3", {" wpłata ", "2026-12-01", "-12.50", Kontrahent, "Alfa"}, {"Przelew", "2026-12-02", "-7.25", Kontrahent, "Alfa"})
        Assert.Equal({1, 1, 12.5D}, {Z(0)("BZp_DDfID"), Z(0)("BZp_Kierunek"), Z(0)("BZp_Kwota")})
        Assert.Equal({2, -1, 7.25D}, {Z(1)("BZp_DDfID"), Z(1)("BZp_Kierunek"), Z(1)("BZp_Kwota")})
    End Sub

    <Fact>
    Sub Demo_ksieguje_piec_wierszy_z_data_i_pomija_bez_daty()
        ' Eight rows, with row 1 dated DBNull: row 1 is skipped and only five are posted, rows 0
        ' and 2 to 5, while _Czy_Wersja_Demo stays True.
        Dim Wiersze = Enumerable.Range(0, 8).Select(Function(i) New Object() {"Wpłata", If(i = 1, DBNull.Value, "2026-12-01"), "1", Kontrahent, "Alfa"}).ToArray
        Dim Z = Importuj("R4", Wiersze)
        Assert.Equal({"opis 0", "opis 2", "opis 3", "opis 4", "opis 5"}, Z.Select(Function(W) W("BZp_Opis")))
    End Sub

    <Fact>
    Sub Bledny_wiersz_jest_zapisany_w_statusie_a_import_idzie_dalej()
        ' Row 0 has an unparsable date and row 2 the amount "1.250.00"; both fail and go to the
        ' status window, and only row 1 is posted.
        Dim Z = Importuj("R5", {"Wpłata", "zła data", "1", Kontrahent, "Alfa"}, {"Wpłata", "2026-12-01", "2", Kontrahent, "Alfa"}, {"Wpłata", "2026-12-01", "1.250.00", Kontrahent, "Alfa"})
        Assert.Equal({"opis 1"}, Z.Select(Function(W) W("BZp_Opis")))
        Assert.Contains("Błąd (exRaportyKB)", Status)
    End Sub
End Class
