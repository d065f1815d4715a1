' Stand-in for Optima's COM objects, which only Optima itself provides: the login, the session and
' its collections read Optima's database (PostgreSQL here, stubs/optima.sql) through the
' connection string "Optima" of the program's App.config, and Save writes new cash/bank entries.
Namespace CDNBase
    <Runtime.InteropServices.ProgId("CDNBase.Application")>
    Public Class Application
        Private _Operator As String

        ''' <summary>
        ''' Haslo and Firma are ignored in this stub, so any non-empty operator logs in, unlike
        ''' Optima's own login, which checks the operator's password and opens the company named by
        ''' Firma.
        ''' </summary>
        Public Sub Login(Operator_ As String, Haslo As String, Firma As String)
            If String.IsNullOrEmpty(Operator_) Then Throw New ArgumentException("Nie podano operatora Optimy.")
            _Operator = Operator_
        End Sub

        Public Sub Logout()
            _Operator = Nothing
        End Sub

        Public Function CreateSession() As Sesja
            If _Operator Is Nothing Then Throw New InvalidOperationException("Brak zalogowanego operatora Optimy.")
            Return New Sesja
        End Function
    End Class

    Public Class Sesja
        Private ReadOnly Nowe As New List(Of OP_KASBOLib.ZapisKB)

        Public Function CreateObject(Nazwa As String) As Object
            Select Case Nazwa.ToUpper
                Case "CDN.ZAPISYKB" : Return New Kolekcja(GetType(Obiekt), "CDN.BnkZapisy", "", Nowe)
                Case "CDN.RACHUNKI" : Return New Kolekcja(GetType(OP_KASBOLib.Rachunek), "CDN.BnkRachunki")
                Case "CDN.RAPORTYKB" : Return New Kolekcja(GetType(Obiekt), "CDN.BnkRaporty")
                Case "CDN.DEFINICJEDOKUMENTOW" : Return New Kolekcja(GetType(Obiekt), "CDN.DefDokumenty")
                Case "CDN.KONTRAHENCI" : Return New Kolekcja(GetType(Obiekt), "CDN.Kontrahenci")
                Case "CDN.PRACOWNICY" : Return New CDNPrac.Pracownicy
            End Select
            Throw New ArgumentException("Nieznany obiekt Optimy: " & Nazwa)
        End Function

        ''' <summary>Writes the session's new entries, each numbered from its document's symbol and a running number.</summary>
        Public Sub Save()
            Using Polaczenie = Baza.Polacz(), Transakcja = Polaczenie.BeginTransaction
                For Each Z In Nowe
                    Dim Numer = CInt(Baza.Polecenie(Polaczenie, "SELECT COALESCE(MAX(BZp_Numer), 0) + 1 FROM CDN.BnkZapisy WHERE BZp_DDfID = @p0", Z.DefinicjaDokumentu.ID).ExecuteScalar)
                    Z.Numerator.NumerPelny = Z.DefinicjaDokumentu.Wiersz("DDf_Symbol") & "/" & Numer
                    Baza.Polecenie(Polaczenie, "INSERT INTO CDN.BnkZapisy (BZp_BRaID, BZp_BRpID, BZp_DDfID, BZp_Numer, BZp_NumerPelny, BZp_NumerObcy, BZp_PodmiotTyp, BZp_PodmiotID, BZp_Nazwa1, BZp_Nazwa2, BZp_Nazwa3, BZp_Opis, BZp_DataDok, BZp_Kwota, BZp_Kierunek) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14)",
                        Z.Rachunek.ID, Z.RaportKB.ID, Z.DefinicjaDokumentu.ID, Numer, Z.Numerator.NumerPelny, Z.NumerObcy, Z.PodTypZrodla, Z.Podmiot?.ID, Z.Nazwa1, Z.Nazwa2, Z.Nazwa3, Z.Opis, Z.DataDok, Z.Kwota, Z.Kierunek).ExecuteNonQuery()
                Next
                Transakcja.Commit()
            End Using
            Nowe.Clear()
        End Sub
    End Class

    ''' <summary>A row of one of Optima's tables; its first column is its ID.</summary>
    Public Class Obiekt
        Public Wiersz As DataRow

        Public ReadOnly Property ID As Integer
            Get
                Return CInt(Wiersz(0))
            End Get
        End Property
    End Class

    ''' <summary>One of Optima's tables, as a collection of objects of the type Typ.</summary>
    Public Class Kolekcja
        Private ReadOnly Typ As Type, Tabela As String, Warunek As String, Nowe As List(Of OP_KASBOLib.ZapisKB)

        Public Sub New(Typ As Type, Tabela As String, Optional Warunek As String = "", Optional Nowe As List(Of OP_KASBOLib.ZapisKB) = Nothing)
            Me.Typ = Typ
            Me.Tabela = Tabela
            Me.Warunek = Warunek
            Me.Nowe = Nowe
        End Sub

        ''' <summary>The first row that the filter matches; fails where none does.</summary>
        Public Function Item(Filtr As String) As Object
            Using Polaczenie = Baza.Polacz(), Czytnik = Baza.Polecenie(Polaczenie, "SELECT * FROM " & Tabela & " WHERE (" & Filtr & ")" & Warunek).ExecuteReader
                Dim Wynik As New DataTable
                Wynik.Load(Czytnik)
                If Wynik.Rows.Count = 0 Then Throw New KeyNotFoundException("Brak obiektu w " & Tabela & " dla: " & Filtr)
                Dim O As Obiekt = Activator.CreateInstance(Typ)
                O.Wiersz = Wynik.Rows(0)
                Return O
            End Using
        End Function

        ''' <summary>A new entry, written by the session's Save.</summary>
        Public Function AddNew() As Object
            Dim Z As New OP_KASBOLib.ZapisKB
            Nowe.Add(Z)
            Return Z
        End Function
    End Class

    Friend Module Baza
        Function Polacz() As DbConnection
            Dim Ustawienia = ConfigurationManager.ConnectionStrings("Optima")
            Dim Polaczenie = DbProviderFactories.GetFactory(Ustawienia.ProviderName).CreateConnection
            Polaczenie.ConnectionString = Ustawienia.ConnectionString
            Polaczenie.Open()
            Return Polaczenie
        End Function

        Function Polecenie(Polaczenie As DbConnection, Sql As String, ParamArray Wartosci() As Object) As DbCommand
            Dim P = Polaczenie.CreateCommand
            P.CommandText = Sql
            For i = 0 To Wartosci.Length - 1
                Dim Parametr = P.CreateParameter
                Parametr.ParameterName = "p" & i
                Parametr.Value = If(Wartosci(i), DBNull.Value)
                P.Parameters.Add(Parametr)
            Next
            Return P
        End Function
    End Module
End Namespace

Namespace OP_KASBOLib
    Public Class Rachunek
        Inherits CDNBase.Obiekt
    End Class

    Public Class NumeratorClass
        Public NumerPelny As String
    End Class

    Public Class ZapisKB
        Public ReadOnly Numerator As New NumeratorClass
        Public Rachunek As Rachunek
        Public RaportKB, DefinicjaDokumentu, Podmiot, DataDok As Object
        Public Kwota As Decimal
        Public NumerObcy, Nazwa1, Nazwa2, Nazwa3, Opis As String
        Public PodTypZrodla, Kierunek As Integer
    End Class
End Namespace

Namespace CDNPrac
    Public Class Pracownicy
        Inherits CDNBase.Kolekcja

        Public Sub New()
            MyBase.New(GetType(PracownikClass), "CDN.Pracownicy")
        End Sub
    End Class

    Public Class PracownikClass
        Inherits CDNBase.Obiekt

        ''' <summary>The employee's etat records.</summary>
        Public ReadOnly Property Historia As CDNBase.Kolekcja
            Get
                Return New CDNBase.Kolekcja(GetType(HistoriaClass), "CDN.PracEtaty", " AND PRE_PraId = " & ID)
            End Get
        End Property
    End Class

    Public Class HistoriaClass
        Inherits CDNBase.Obiekt
    End Class
End Namespace
