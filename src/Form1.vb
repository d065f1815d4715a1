' Lets the user choose an active bank account and one of its bank reports from the CDN bank
' tables, read an Excel sheet of statement rows, and save those rows into the chosen report. The
' constructor registers the required modules and sets up the connection. Form1_Load then fills the
' account list and that account's reports. The read button fills the shared _DataTable sorted by
' posting date and enables saving. The save button logs in, passes the account acronym and report
' id on, and disables itself again.
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_JK_MT940
Imports System.Data.OleDb
Imports System.IO


Public Class Form1
    Public JK_Progres As New JK_Bibliotekax_4.JK_Progress
    ''' <summary>
    ''' Set to "XLS" by the read button; nothing else in this form reads it.
    ''' </summary>
    Public _Rodzaj_Importu As String = "" 'czy import XLS
    ''' <summary>
    ''' Stays True while the form is being built and turns False at the end of the Load setup.
    ''' </summary>
    Public _load As Boolean = True
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew("Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", "KB", "", Nothing, Nothing)

        ' Add any initialization after the InitializeComponent() call.
        JK_Bibliotekax_4.JK_Funkcje_Graficzne.JK_Dodaj_Handler_MouseEnter_Leave(Me)

        _Wspolpraca_Z_Optima = True
        _Sprawdzac_Wersje = False
        Ustal_Connection(Me, "KB;KP", True)
        ' If Tag is False once the connection step has run, the whole process ends and the form is
        ' never shown.
        If Tag = False Then End
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SS_Dolny.Visible = True
        SS_Gorny.Visible = True
        _Czy_Wersja_Demo = _Czy_Wersja_Demo
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now().ToString & 12345, True, ""), True, ""), False)
        _load = False

        TSL_Status.Visible = True
        TSL_Status.Text = ""
        ' Only active accounts are listed, shown as "[acronym] name" and sorted by that text; the
        ' save button parses this exact format.
        Dim DT_Rachunki As DataTable = Tabela_Select("BRa_BRaID, '[' + BRa_Akronim + '] ' + BRa_Nazwa AS BRa_Akronim", "CDN.BnkRachunki", "(BRa_Nieaktywny = 0)", "'[' + BRa_Akronim + '] ' + BRa_Nazwa", False, 0)
        ComboBox_Rejestr.DisplayMember = "BRa_Akronim"
        ComboBox_Rejestr.ValueMember = "BRa_BRaID"
        ComboBox_Rejestr.DataSource = DT_Rachunki

        ' Parsed as (SelectedIndex = -1) = False, so this runs only when an account is selected;
        ' the reports query matches the one in the SelectedIndexChanged handler.
        If ComboBox_Rejestr.SelectedIndex = -1 = False Then
            Dim DT As DataTable = Tabela_Select("BRp_BRpID, BRp_NumerPelny", "CDN.BnkRaporty", "(BRp_BRaID = " & ComboBox_Rejestr.SelectedValue & ")", "BRp_NumerPelny", False, 0)
            ComboBox_Raport.DisplayMember = "BRp_NumerPelny"
            ComboBox_Raport.ValueMember = "BRp_BRpID"
            ComboBox_Raport.DataSource = DT

            ' With no reports, SelectedValue stays Nothing, and CInt turns it into 0 when saving.
            If ComboBox_Raport.Items.Count > 0 Then ComboBox_Raport.SelectedIndex = 0
        End If

        Button_Zapisz.Enabled = False
    End Sub

    Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj_XLS.Click
        _Rodzaj_Importu = "XLS"
        Wczytaj_XLS()
    End Sub
    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        If JK_CDN_LogowanieAutomatyczne("KB", Nothing) = False Then Exit Sub
        ' This takes the acronym between the leading "[" and the first "]" of the display text
        ' built in Form1_Load. For example, "[BANK1] Rachunek" gives "BANK1". With no register
        ' chosen the acronym is empty, and each row fails on its account in the status window.
        Dim Akronim As String = Mid(ComboBox_Rejestr.Text, 2, Math.Max(InStr(ComboBox_Rejestr.Text, "]") - 2, 0))
        JK_KB_z_XLS_1_Dodaj_ZapisKB_XLS(Akronim, CInt(ComboBox_Raport.SelectedValue))
        ' Saving again requires reading a sheet again.
        Button_Zapisz.Enabled = False
    End Sub
    Private Sub ComboBox_Rejestr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Rejestr.SelectedIndexChanged
        If ComboBox_Rejestr.SelectedIndex = -1 = False Then
            Dim DT As DataTable = Tabela_Select("BRp_BRpID, BRp_NumerPelny", "CDN.BnkRaporty", "(BRp_BRaID = " & ComboBox_Rejestr.SelectedValue & ")", "BRp_NumerPelny", False, 0)
            ComboBox_Raport.DisplayMember = "BRp_NumerPelny"
            ComboBox_Raport.ValueMember = "BRp_BRpID"
            ComboBox_Raport.DataSource = DT

            If ComboBox_Raport.Items.Count > 0 Then ComboBox_Raport.SelectedIndex = 0
        End If
    End Sub
    Private Sub Wczytaj_XLS()
        ' Resetting before the dialog means a cancelled or failed read leaves no old rows and
        ' keeps saving disabled.
        _DataTable = New DataTable
        Wyciagi = Nothing
        Button_Zapisz.Enabled = False

        Dim dlg As New OpenFileDialog()
        dlg.Filter = "Excel 2007|*.xlsx|Excel 97-2003|*.xls"
        dlg.FileName = "*.xlsx"
        dlg.ShowDialog()
        Me.Refresh()
        ' Parsed as (FileName = "*.xls") = False And (FileName = "*.xlsx") = False; a cancelled
        ' dialog keeps the "*.xlsx" placeholder, so nothing is read.
        If dlg.FileName = "*.xls" = False And dlg.FileName = "*.xlsx" = False Then
            module_jk_progres.JK_Progres_Pokaz_Center_Form(Me, JK_Progres)
            ' Removes the file name from the full path, so "C:\dane\wyciag.xlsx" gives
            ' "C:\dane\schema.ini".
            Dim pth As String = dlg.FileName.Replace(dlg.SafeFileName, "") & "schema.ini"
            Dim Schemat_Uzytkownika As Byte() = Nothing
            Try
                ' schema.ini is written into the folder of the chosen file, with a section named
                ' after that file that declares columns F0 to F50 as text. Once the sheet has been
                ' read, or has failed to read, it is deleted, or the user's own schema.ini that
                ' was there before is put back.
                If IO.File.Exists(pth) Then Schemat_Uzytkownika = IO.File.ReadAllBytes(pth)
                Using File As IO.Stream = New FileStream(pth, FileMode.Create, FileAccess.Write)
                    Using Plik As StreamWriter = New StreamWriter(File)
                        Plik.WriteLine("[" & dlg.SafeFileName & "]")
                        Plik.WriteLine("Format=CSVDelimited")
                        Plik.WriteLine("DecimalSymbol=.")
                        Plik.WriteLine("DateTimeFormat=yyyy-MMM-dd")
                        ' Writes 51 column entries, Col0 to Col50.
                        For i = 0 To 50
                            Plik.WriteLine("Col" & i & "=F" & i & " Text Width 100")
                        Next
                        Plik.Close()
                        Plik.Dispose()
                    End Using
                    File.Close()
                    File.Dispose()
                End Using

                Dim ConStr As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & dlg.FileName & ";Extended Properties='Excel 12.0;HDR=YES';"
                ' The sheet must be named Arkusz1 and its first row holds the headers; in demo
                ' mode only the first 5 rows are read.
                Dim SQLstat As String = "SELECT " & IIf(_Czy_Wersja_Demo = True, " TOP  5 ", "") & " * FROM [Arkusz1$]"
                Using Conn As New OleDb.OleDbConnection(ConStr)
                    Conn.Open()

                    Dim Comm As New OleDb.OleDbCommand(SQLstat, Conn)
                    Dim QA As New OleDb.OleDbDataAdapter(Comm)
                    QA.Fill(_DataTable)
                    QA.Dispose()
                    Comm.Dispose()
                End Using

                ' Sorts ascending by the "Data księgowania" column. A sheet without that column,
                ' or one with no data rows, makes this throw (CopyToDataTable fails on no rows),
                ' so saving stays disabled.
                _DataTable = _DataTable.Select("1=1", "[Data księgowania] ASC").CopyToDataTable
                Button_Zapisz.Enabled = True
            Catch ex As Exception
                module_jk_progres.JK_Progres_Ukryj(JK_Progres)
                ' The progress window is hidden before the error message is shown.
                JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "Błąd", ex.Message, "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
            Finally
                Try
                    ' Runs whether the read succeeded or failed; an error while deleting or
                    ' restoring the schema is caught here and does not reach the user as the read
                    ' error.
                    If Schemat_Uzytkownika Is Nothing Then IO.File.Delete(pth) Else IO.File.WriteAllBytes(pth, Schemat_Uzytkownika)
                Catch ex As Exception
                    oo()
                End Try
            End Try
            ' On failure the progress window has already been hidden once, so this second call
            ' repeats it.
            module_jk_progres.JK_Progres_Ukryj(JK_Progres)
        End If
    End Sub
End Class
