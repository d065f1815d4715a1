''' <summary>
''' Copies the rows of _DataTable into cash and bank entries on the account named by _Bra_Akronim,
''' inside the report whose ID is _BRp_BRpID. For each row with a booking date, it opens a session
''' and creates an entry. Column T picks KP or KW and the direction. The row's account number is
''' matched in the payment schema table to find the subject, with the !NIEOKREŚLONY! contractor as
''' the fallback. A failed row is logged and the loop moves on. The shared table must be filled
''' before the call, and logout runs once after the loop.
''' </summary>
Module JK_Santander_KB

    Public Wyciagi As JK_Bibliotekax_4.Module_JK_MT940.JK_MT940_Wyciagi

    ''' <summary>
    ''' Shared input table. The sub reads its columns "Data księgowania", "Kontrahent", "T",
    ''' "Numer", "Rachunek", "Opis transakcji" and "Kwota w walucie" by name, so a missing column
    ''' makes the row fail.
    ''' </summary>
    Public _DataTable As New DataTable

    Public Sub JK_KB_z_XLS_1_Dodaj_ZapisKB_XLS(ByVal _Bra_Akronim As String, ByVal _BRp_BRpID As Integer)
        ' With an empty table nothing is logged and no logout happens; only the status label is
        ' cleared at the end.
        If _DataTable.Rows.Count > 0 Then
            JK_Bibliotekax_4.Form_Status_Dodaj_Opis(IIf(JK_Bibliotekax_4.Module_JK_Licencja._Czy_Wersja_Demo = True, "#C", "") & "Liczba zapisów do przeniesienia: " & _DataTable.Rows.Count & IIf(JK_Bibliotekax_4.Module_JK_Licencja._Czy_Wersja_Demo = True, " - wersja DEMO przenosi max 5 zapisów.", ""), False, "", False, False)
            Dim _LiczbaZapisow As Integer = 0
            For Each row As DataRow In _DataTable.Rows
                If IsDBNull(row.Item("Data księgowania")) = False Then
                    ' Only rows with a booking date are counted. In demo mode with eight dated
                    ' rows, the sixth one ends the loop, so five are processed.
                    _LiczbaZapisow = _LiczbaZapisow + 1
                    If JK_Bibliotekax_4.Module_JK_Licencja._Czy_Wersja_Demo = True And _LiczbaZapisow > 5 Then Exit For
                    JK_Bibliotekax_4.Form_Status_Dodaj_Opis("Generuję zapisy dla kontrahenta: " & row.Item("Kontrahent"), False, "", False, False)
                    Form1.TSL_Status.Text = "Generuję zapisy dla kontrahenta: " & vbNewLine & row.Item("Kontrahent")
                    ' Lets the status label repaint while the loop keeps the UI thread busy.
                    My.Application.DoEvents()
                    Dim _ElementCDN As Object
                    Dim _RachunekKB As OP_KASBOLib.Rachunek
                    Dim _ZapisKB As OP_KASBOLib.ZapisKB
                    Dim _Numerator As OP_KASBOLib.NumeratorClass
                    Dim _PracEtaty_DataTable As DataTable
                    Dim _Pracownik As CDNPrac.PracownikClass = Nothing
                    Dim _PracownicyList As CDNPrac.Pracownicy = Nothing
                    Dim _PracownikEtat As CDNPrac.HistoriaClass = Nothing
                    Dim _SchematPlatnosci_DataTable As DataTable
                    Dim _DefinicjaDokumentu As Object
                    Dim _Numer_Rachunku As String
                    Try
                        ' A new session is made for every row and stored in the shared module
                        ' field, so every CreateObject and Save call below works on this row's
                        ' session.
                        Module_LogowanieAutomatyczne.JK_OPT_Sesja = Module_LogowanieAutomatyczne.JK_OPT_Login.CreateSession
                        _ElementCDN = Module_LogowanieAutomatyczne.JK_OPT_Sesja.CreateObject("CDN.ZapisyKB")
                        _ZapisKB = _ElementCDN.AddNew
                        _Numerator = _ZapisKB.Numerator
                        Try
                            ' Single quotes are doubled so the acronym fits inside the quoted
                            ' filter; O'Neil becomes O''Neil.
                            _RachunekKB = Module_LogowanieAutomatyczne.JK_OPT_Sesja.CreateObject("CDN.Rachunki").Item(" Bra_Akronim = '" & _Bra_Akronim.Replace("'", "''") & "' ")
                            _ZapisKB.Rachunek = _RachunekKB
                            _ZapisKB.RaportKB = Module_LogowanieAutomatyczne.JK_OPT_Sesja.CreateObject("cdn.RaportyKB").Item(" BRp_BRpID = " & _BRp_BRpID & " ")
                            Try
                                ' The same test on column T is repeated for Kierunek, so KP
                                ' entries always get direction 1 and KW entries -1.
                                _DefinicjaDokumentu = Module_LogowanieAutomatyczne.JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow").Item(" DDf_Symbol = '" & IIf(row.Item("T").ToString.Trim.ToUpper = "WPŁATA", "KP", "KW") & "' ")
                                _ZapisKB.DefinicjaDokumentu = _DefinicjaDokumentu

                                _ZapisKB.NumerObcy = row.Item("Numer") & ""
                                ' Spaces and dashes are removed before the lookup, so "12 3456-78"
                                ' is compared as "12345678" against SPL_RachunekNr0.
                                _Numer_Rachunku = (row.Item("Rachunek") & "").Trim.Replace(" ", "").Replace("-", "")
                                If _Numer_Rachunku.Trim <> "" Then
                                    _SchematPlatnosci_DataTable = JK_Bibliotekax_4.Tabela_Select("SPL_PodmiotTyp, SPL_PodmiotID, SPL_RachunekNr, SPL_RachunekNr0", "CDN.SchematPlatnosci", "(SPL_RachunekNr0 = N'" & _Numer_Rachunku.Replace("'", "''") & "')", "", False, 0)
                                    Try
                                        ' Only the first matching schema row is used. When no row
                                        ' matches, Rows(0) throws, and the Catch below switches to
                                        ' the placeholder contractor.
                                        Select Case CInt(_SchematPlatnosci_DataTable.Rows(0).Item("SPL_PodmiotTyp"))
                                            Case 1 'Kontrahent
                                                JK_Bibliotekax_4.Form_Status_Dodaj_Opis("Szukam kontrahenta o Knt_KntID = " & _SchematPlatnosci_DataTable.Rows(0).Item("SPL_PodmiotID") & " i SPL_RachunekNr0 = " & _Numer_Rachunku, False, "", False, False)
                                                _ZapisKB.PodTypZrodla = 1
                                                _ZapisKB.Podmiot = Module_LogowanieAutomatyczne.JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").item(" Knt_KntID = " & _SchematPlatnosci_DataTable.Rows(0).Item("SPL_PodmiotID") & " ")
                                            Case 2 'Inny podmiot
                                            Case 3 'Pracownik
                                                JK_Bibliotekax_4.Form_Status_Dodaj_Opis("Szukam pracownika o PRE_PreID = " & _SchematPlatnosci_DataTable.Rows(0).Item("SPL_PodmiotID") & " i SPL_RachunekNr0 = " & _Numer_Rachunku, False, "", False, False)
                                                ' For an employee, SPL_PodmiotID is taken as a
                                                ' PRE_PreID; its PRE_PraId then loads the employee
                                                ' object.
                                                _PracEtaty_DataTable = JK_Bibliotekax_4.Tabela_Select("PRE_Kod, PRE_PraId", "CDN.PracEtaty", " PRE_PreID = " & _SchematPlatnosci_DataTable.Rows(0).Item("SPL_PodmiotID"), "", False, 0)

                                                _PracownicyList = Module_LogowanieAutomatyczne.JK_OPT_Sesja.CreateObject("CDN.Pracownicy")
                                                _Pracownik = _PracownicyList.Item(" Pra_PraID = " & _PracEtaty_DataTable.Rows(0).Item("PRE_PraId"))
                                                ' Takes the employee's history entry whose
                                                ' Pre_dataDo equals the fixed date in the filter;
                                                ' that entry, not the employee, becomes the subject.
                                                _PracownikEtat = _Pracownik.Historia.Item("Pre_dataDo = '2999-12-31'")
                                                _ZapisKB.PodTypZrodla = 3
                                                _ZapisKB.Podmiot = _PracownikEtat
                                                JK_Bibliotekax_4.oo()
                                        End Select
                                    Catch ex As Exception
                                        ' Any error while resolving the subject lands here,
                                        ' including a failed employee lookup, not only a missing
                                        ' account match.
                                        JK_Bibliotekax_4.Form_Status_Dodaj_Opis("#P" & "Brak kontrahenta z rachunkiem " & _Numer_Rachunku & ", użyję kontrahenta !NIEOKREŚLONY!", False, "", False, False)
                                        _ZapisKB.PodTypZrodla = 1
                                        _ZapisKB.Podmiot = Module_LogowanieAutomatyczne.JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").item("Knt_Kod = '!NIEOKREŚLONY!'")
                                        ' The counterparty name is split into 50-character slices.
                                        ' A 120-character name gives 50, 50 and 20, and anything
                                        ' past 150 characters is dropped.
                                        _ZapisKB.Nazwa1 = Mid(row.Item("Kontrahent") & "", 1, 50)
                                        _ZapisKB.Nazwa2 = Mid(row.Item("Kontrahent") & "", 51, 50)
                                        _ZapisKB.Nazwa3 = Mid(row.Item("Kontrahent") & "", 101, 50)
                                    End Try

                                Else
                                    JK_Bibliotekax_4.Form_Status_Dodaj_Opis("#P" & "Pusty numeru rachunku, użyję kontrahenta !NIEOKREŚLONY!", False, "", False, False)
                                    _ZapisKB.PodTypZrodla = 1
                                    _ZapisKB.Podmiot = Module_LogowanieAutomatyczne.JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").item("Knt_Kod = '!NIEOKREŚLONY!'")
                                    _ZapisKB.Nazwa1 = Mid(row.Item("Kontrahent") & "", 1, 50)
                                    _ZapisKB.Nazwa2 = Mid(row.Item("Kontrahent") & "", 51, 50)
                                    _ZapisKB.Nazwa3 = Mid(row.Item("Kontrahent") & "", 101, 50)
                                End If
                                ' & "" turns a DBNull description into an empty string instead of
                                ' failing.
                                _ZapisKB.Opis = row.Item("Opis transakcji") & ""
                                Try
                                    ' A date that fails to parse is logged and the row is not
                                    ' saved: the error goes on to the Catch below.
                                    _ZapisKB.DataDok = JK_Bibliotekax_4.JK_Data_Parse(row.Item("Data księgowania"), "")
                                Catch ex As Exception
                                    JK_Bibliotekax_4.oo()
                                    JK_Bibliotekax_4.Form_Status_Dodaj_Opis("#C" & "Błąd (DataDok) : " & ex.Message, False, "", False, False)
                                    ' Rethrowing skips Save, so the exRaportyKB handler logs the
                                    ' error and this row gets no entry.
                                    Throw
                                End Try

                                Try
                                    ' The dot becomes a comma before CDec, so the conversion
                                    ' depends on a comma-decimal culture. The amount is stored
                                    ' unsigned because Kierunek carries the sign. For example,
                                    ' "-12.50" is stored as 12.50. If parsing fails, the error
                                    ' goes on to the Catch below and the row is not saved.
                                    _ZapisKB.Kwota = Math.Abs(CDec(row.Item("Kwota w walucie").ToString.Replace(".", ",")))
                                Catch ex As Exception
                                    JK_Bibliotekax_4.oo()
                                    Throw
                                End Try
                                _ZapisKB.Kierunek = IIf(row.Item("T").ToString.Trim.ToUpper = "WPŁATA", 1, -1)
                                ' Save is reached only when every field above was set; the entry's
                                ' number can be read only after this point.
                                Module_LogowanieAutomatyczne.JK_OPT_Sesja.Save()

                                ' The amount is parsed again the same way for the message.
                                ' Direction 1 gets the "#S" prefix and -1 gets "#N".
                                JK_Bibliotekax_4.Form_Status_Dodaj_Opis("#" & IIf(_ZapisKB.Kierunek = 1, "S", "N") & "Dodano zapis KB (" & _Numerator.NumerPelny & ") na kwotę: " & Math.Abs(CDec(row.Item("Kwota w walucie").ToString.Replace(".", ","))), False, "", False, False)
                            Catch exRaportyKB As Exception
                                JK_Bibliotekax_4.oo()
                                JK_Bibliotekax_4.Form_Status_Dodaj_Opis("#C" & "Błąd (exRaportyKB): " & exRaportyKB.Message, False, "", False, False)
                            End Try
                        Catch exRachunki As Exception
                            ' Reached when the account or report lookup fails, for example when
                            ' _Bra_Akronim or _BRp_BRpID matches nothing.
                            JK_Bibliotekax_4.Form_Status_Dodaj_Opis("#C" & "Błąd (exRachunki): " & exRachunki.Message, False, "", False, False)
                        End Try
                    Catch ex As Exception
                        ' Catches failures while creating the session or the new entry. The inner
                        ' message is added when there is one.
                        If IsNothing(ex.InnerException) = False Then
                            JK_Bibliotekax_4.Form_Status_Dodaj_Opis("#C" & "Błąd generowania zapisu!" & vbNewLine & "proponuję sprawdzić czy zakres dat jest poprawny i czy raport jest otwarty." & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.InnerException.Message, False, "", False, False)
                        Else
                            JK_Bibliotekax_4.Form_Status_Dodaj_Opis("#C" & "Błąd generowania zapisu!" & vbNewLine & "proponuję sprawdzić czy zakres dat jest poprawny i czy raport jest otwarty." & vbNewLine & vbNewLine & ex.Message, False, "", False, False)
                        End If
                    End Try
                End If
            Next
            ' Logout runs once, after all rows, even though a session was created for each row.
            JK_Bibliotekax_4.JK_Module_Optima.Wylogowanie(Nothing, False)
            My.Application.DoEvents()
        End If
        ' Runs whether or not any rows were processed, so the label never keeps the last
        ' contractor name.
        Form1.TSL_Status.Text = ""
    End Sub
End Module
