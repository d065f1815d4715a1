Public Module JK_Module1
    ''' <summary>The program's additional parameters, one list of values each.</summary>
    Public MyApp_Par_Dodatkowe As New JK_Parametry

    Public Class JK_Parametry
        Inherits List(Of Object())

        Public Sub AddNew(ParamArray Wartosci() As Object)
            Add(Wartosci)
        End Sub
    End Class
End Module

Public Module JK_Funkcje_Graficzne
    ''' <summary>Background of a message window, as its colour.</summary>
    Public Enum _Tlo
        Czerwony = &HFFF08080
    End Enum

    Public Enum _Ikona
        Blad
    End Enum

    Public Enum _Button_Ikona
        Brak
        OK
    End Enum

    ''' <summary>Highlights each button of the form, at any depth, while the mouse is over it.</summary>
    Public Sub JK_Dodaj_Handler_MouseEnter_Leave(Kontener As Control)
        For Each Element As Control In Kontener.Controls
            If TypeOf Element Is Button Then
                AddHandler Element.MouseEnter, Sub(s, e) s.BackColor = Color.LightSkyBlue
                AddHandler Element.MouseLeave, Sub(s, e)
                                                   s.ResetBackColor()
                                                   s.UseVisualStyleBackColor = True
                                               End Sub
            End If
            JK_Dodaj_Handler_MouseEnter_Leave(Element)
        Next
    End Sub

    ''' <summary>Shows a message window with the background Tlo and waits for OK.</summary>
    Public Function JK_Komunikat(Tlo As _Tlo, Ikona As _Ikona, Tytul As String, Tresc As String, ParamArray Przyciski() As Object) As DialogResult
        Using Okno As New Form_Komunikat(Color.FromArgb(Tlo), Tytul, Tresc)
            Return Okno.ShowDialog()
        End Using
    End Function
End Module

Public Module Module_JK_Progres
    Public Sub JK_Progres_Pokaz_Center_Form(Forma As Form, Progres As JK_Progress)
        Progres.Location = New Point(Forma.Left + (Forma.Width - Progres.Width) \ 2, Forma.Top + (Forma.Height - Progres.Height) \ 2)
        Progres.Show(Forma)
        Progres.Refresh()
    End Sub

    Public Sub JK_Progres_Ukryj(Progres As JK_Progress)
        Progres.Hide()
    End Sub
End Module

Public Module Module_JK_Licencja
    ''' <summary>The licence's verdict: no licence key exists, so the program runs as the demo version.</summary>
    Public _Czy_Wersja_Demo As Boolean = True
End Module

Public Module Module_JK_MT940
    Public Class JK_MT940_Wyciagi
    End Class
End Module

Public Module JK_Rejestry
    ''' <summary>Writes the value under the current user's registry key of the program.</summary>
    Public Sub Rejestr_Zapisz(Nazwa As String, Wartosc As String, ParamArray Opcje() As Object)
        Using Klucz = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & Application.ProductName)
            Klucz.SetValue(Nazwa, Wartosc)
        End Using
    End Sub
End Module

Public Module Module_LogowanieAutomatyczne
    Public JK_OPT_Login As Object
    Public JK_OPT_Sesja As Object
End Module

Public Module JK_Module_Optima
    Public Sub Wylogowanie(ParamArray Opcje() As Object)
        If JK_OPT_Login IsNot Nothing Then JK_OPT_Login.Logout()
        JK_OPT_Login = Nothing
        JK_OPT_Sesja = Nothing
    End Sub
End Module

Public Module JK_Funkcje
    Public _Wspolpraca_Z_Optima As Boolean
    Public _Sprawdzac_Wersje As Boolean
    Private _Polaczenie As DbConnection
    Private _Form_Status As Form_Status

    ''' <summary>
    ''' Opens the connection to Optima's database that App.config names "Optima" and sets the
    ''' form's Tag True; where that fails, shows the error and sets Tag False.
    ''' </summary>
    Public Sub Ustal_Connection(Forma As Form, ParamArray Opcje() As Object)
        Try
            Dim Ustawienia = ConfigurationManager.ConnectionStrings("Optima")
            _Polaczenie = DbProviderFactories.GetFactory(Ustawienia.ProviderName).CreateConnection
            _Polaczenie.ConnectionString = Ustawienia.ConnectionString
            _Polaczenie.Open()
            Forma.Tag = True
        Catch ex As Exception
            JK_Komunikat(_Tlo.Czerwony, _Ikona.Blad, "Błąd połączenia z bazą Optimy", ex.Message)
            Forma.Tag = False
        End Try
    End Sub

    ''' <summary>Runs SELECT Kolumny FROM Tabela [WHERE Warunek] [ORDER BY Sortowanie].</summary>
    Public Function Tabela_Select(Kolumny As String, Tabela As String, Warunek As String, Sortowanie As String, ParamArray Opcje() As Object) As DataTable
        Using Polecenie = _Polaczenie.CreateCommand
            Polecenie.CommandText = "SELECT " & Kolumny & " FROM " & Tabela & If(Warunek = "", "", " WHERE " & Warunek) & If(Sortowanie = "", "", " ORDER BY " & Sortowanie)
            Dim Wynik As New DataTable
            Using Czytnik = Polecenie.ExecuteReader
                Wynik.Load(Czytnik)
            End Using
            Return Wynik
        End Using
    End Function

    ''' <summary>Logs into Optima as the operator that App.config names, with its password and company.</summary>
    Public Function JK_CDN_LogowanieAutomatyczne(ParamArray Opcje() As Object) As Boolean
        Try
            JK_OPT_Login = CreateObject("CDNBase.Application")
            JK_OPT_Login.Login(ConfigurationManager.AppSettings("Optima_Operator"), ConfigurationManager.AppSettings("Optima_Haslo"), ConfigurationManager.AppSettings("Optima_Firma"))
            Return True
        Catch ex As Exception
            JK_OPT_Login = Nothing
            JK_Komunikat(_Tlo.Czerwony, _Ikona.Blad, "Błąd logowania do Optimy", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Encrypts Tekst with Klucz, or with the library's own key where Klucz is empty; there is no decrypting direction.</summary>
    Public Function JK_Kr(Tekst As String, Szyfruj As Boolean, Klucz As String) As String
        Using Szyfr = Aes.Create(), Skrot = SHA256.Create()
            Szyfr.Key = Skrot.ComputeHash(Text.Encoding.UTF8.GetBytes(If(Klucz = "", "JK_Bibliotekax_4", Klucz)))
            Szyfr.IV = New Byte(15) {}
            Dim Dane = Text.Encoding.UTF8.GetBytes(Tekst)
            Return Convert.ToBase64String(Szyfr.CreateEncryptor.TransformFinalBlock(Dane, 0, Dane.Length))
        End Using
    End Function

    ''' <summary>The date in a cell: a Date as it is, text parsed in the current culture.</summary>
    Public Function JK_Data_Parse(Wartosc As Object, ParamArray Opcje() As Object) As Date
        If TypeOf Wartosc Is Date Then Return Wartosc
        Return Date.Parse(Wartosc.ToString)
    End Function

    ''' <summary>
    ''' Adds a line to the status window beside the main form. A leading #C (red), #P (orange),
    ''' #S (green) or #N (blue) picks the line's colour and is not shown.
    ''' </summary>
    Public Sub Form_Status_Dodaj_Opis(Opis As String, ParamArray Opcje() As Object)
        If _Form_Status Is Nothing OrElse _Form_Status.IsDisposed Then _Form_Status = New Form_Status
        If Not _Form_Status.Visible Then
            If Application.OpenForms.Count > 0 Then _Form_Status.Location = New Point(Application.OpenForms(0).Right, Application.OpenForms(0).Top)
            _Form_Status.Show()
        End If
        Dim Kolor = Color.Black
        If Opis.Length > 1 AndAlso Opis(0) = "#" AndAlso "CPSN".Contains(Opis(1)) Then
            Kolor = {Color.Red, Color.DarkOrange, Color.Green, Color.Blue}("CPSN".IndexOf(Opis(1)))
            Opis = Opis.Substring(2)
        End If
        With _Form_Status.Opis
            .SelectionStart = .TextLength
            .SelectionColor = Kolor
            .AppendText(Opis & vbNewLine)
        End With
        _Form_Status.Refresh()
    End Sub

    ''' <summary>Does nothing: a place to stop at in the debugger.</summary>
    Public Sub oo()
    End Sub
End Module
