' Collects log entries in a shared DataTable that a viewer form shows, and can also append each
' entry to a text file. The public Uyari, Bilgi, Okey, Hata and Sql methods stamp a type code, the
' time, an optional elapsed time and a stack trace, then hand them to LogEkle. Rows are kept only
' while the viewer is open or SurekliLog is on; when UIContext is set, table changes are posted to
' it so they happen on that context's thread. Ac runs the viewer on its own STA thread with its
' own message loop, and Kapat closes it through that form's thread.
Partial Public Module Genel

    Partial Public Class NetLog

#Region "Değerler"

        ''' <summary>
        ''' Holds the open viewer; AcikMi treats any non-Nothing value as open, and Kapat sets it
        ''' back to Nothing after disposing.
        ''' </summary>
        Friend Shared Form As Object = Nothing  'Form_NetLog
        ''' <summary>
        ''' When set, LogEkle and Temizle post their table changes here instead of touching Dt on
        ''' the calling thread.
        ''' </summary>
        Friend Shared UIContext As Threading.SynchronizationContext = Nothing

        ''' <summary>
        ''' Rides along with a Sql row in the SQL_PARAMS column; the shorter Sql overloads leave
        ''' paramListe as Nothing or pass no instance at all.
        ''' </summary>
        Friend Class clsSqlParam

            Property connectionString As String = String.Empty
            Property paramListe As List(Of SqlClient.SqlParameter) = Nothing

        End Class

        Private Shared _Dt As DataTable = Nothing
        ''' <summary>
        ''' Serialises what LogEkle does on the callers' threads: row adds with no UIContext and the
        ''' text file writes, with the settings they read.
        ''' </summary>
        Private Shared ReadOnly LogKilit As New Object
        ''' <summary>
        ''' Built on first use; the column order must match the argument order of Dt.Rows.Add in
        ''' LogEkle, since rows are added by position.
        ''' </summary>
        Friend Shared ReadOnly Property Dt As DataTable
            Get
                If _Dt Is Nothing Then
                    _Dt = New DataTable
                    _Dt.Columns.Add("TIP")
                    _Dt.Columns.Add("ZAMAN", GetType(Date))
                    _Dt.Columns.Add("MESAJ")
                    _Dt.Columns.Add("EX", GetType(Exception))
                    _Dt.Columns.Add("SURE")
                    _Dt.Columns.Add("STACK")
                    _Dt.Columns.Add("SQL_PARAMS", GetType(clsSqlParam))
                End If

                Return _Dt
            End Get
        End Property

#End Region

        Friend Shared Sub LogEkle(Tip As String, Zaman As Date, Mesaj As String, Ex As Exception, Sure As String, Stack As String, sqlParam As clsSqlParam)

            If LogKullanilabilir() = False Then Exit Sub    '--> userinteractive modda mı yada ayarlar yüklendi mi kontrol et.

            ' AcikMi and SurekliLog are checked when the posted delegate runs, not when LogEkle is
            ' called, so an entry posted just before the viewer closes can be dropped.
            If UIContext IsNot Nothing Then 'kodun UI Thread'de çalışmadığı durumlar var.
                UIContext.Post(Sub()
                                   If AcikMi() = True OrElse SurekliLog = True Then Dt.Rows.Add(Tip, Zaman, Mesaj, Ex, Sure, Stack, sqlParam)
                               End Sub, Nothing)
            Else
                SyncLock LogKilit
                    ' Without a context the row is added on the caller's thread under LogKilit,
                    ' the same lock the file write below takes.
                    If AcikMi() = True OrElse SurekliLog = True Then Dt.Rows.Add(Tip, Zaman, Mesaj, Ex, Sure, Stack, sqlParam)
                End SyncLock
            End If

            '→ Log'u notepad'e yazdır.
            SyncLock LogKilit
                ' The text file write is independent of the viewer: it happens whenever NotepadYaz
                ' is on, even if no row was added.
                If NotepadYaz = True Then
                    Dim LogYazi As String = String.Empty
                    LogYazi &= "Log Tipi: " & LogTipiAciklama(Tip) & vbCrLf
                    ' Seconds are the finest unit in the file; elapsed time, when given, follows
                    ' in brackets, such as (1,250 ms.) in a culture that groups with commas.
                    LogYazi &= "Zaman: " & $"{Zaman:dd.MM.yyyy HH:mm:ss}"
                    If String.IsNullOrEmpty(Sure) = False Then LogYazi &= " (" & Sure & ")"
                    LogYazi &= vbCrLf & "Mesaj: " & Mesaj & vbCrLf
                    If String.IsNullOrEmpty(Trim(Stack)) = False Then LogYazi &= "StackTrace: " & Stack
                    Try
                        Dim klasor As String = IO.Path.Combine(AppPath, "NetLog")
                        ' {1} is today's date as yyyyMMdd and {0} the process id, so each process
                        ' writes its own file and a new file begins each day.
                        Dim dosya As String = String.Format("NetLog_{1:yyyyMMdd}_{0}.txt", Process.GetCurrentProcess.Id, Date.Now.Date)
                        If IO.Directory.Exists(klasor) = False Then IO.Directory.CreateDirectory(klasor)
                        ' Opened in append mode and closed after every entry, so no handle stays open
                        ' between entries; the lock above keeps two threads from opening it at once.
                        ' Any failure in this block is swallowed and the caller continues.
                        With My.Computer.FileSystem.OpenTextFileWriter(IO.Path.Combine(klasor, dosya), True)
                            .WriteLine(LogYazi)
                            .Flush()
                            .Close()
                        End With
                    Catch ex2 As Exception

                    End Try
                End If
            End SyncLock

        End Sub

        ''' <summary>
        ''' Every public entry point checks this first. A non-interactive process, or one whose
        ''' settings are not loaded yet, logs nothing and reads all settings as False. Mono answers
        ''' UserInteractive False in every process, so there a process with a display counts.
        ''' </summary>
        Private Shared Function LogKullanilabilir() As Boolean

            Return (Environment.UserInteractive OrElse Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY"))) AndAlso Ayarlar.AyarlarYuklendi
        End Function

#Region "Log Ayarları"

        ''' <summary>
        ''' A write made while LogKullanilabilir is False is dropped without notice, so the value is
        ''' not kept for later.
        ''' </summary>
        Friend Shared Property SurekliLog As Boolean
            Get
                If LogKullanilabilir() = False Then Return False
                Return RegeditIslemleri.OpsiyonelBoolOrtak("SurekliLog", "ConsoleParam", False)
            End Get
            Set(value As Boolean)
                If LogKullanilabilir() = False Then Exit Property
                RegeditIslemleri.OpsiyonelBoolOrtak("SurekliLog", "ConsoleParam", False) = value
            End Set
        End Property

        Friend Shared Property HerZamanUstte As Boolean
            Get
                If LogKullanilabilir() = False Then Return False
                Return RegeditIslemleri.OpsiyonelBoolOrtak("HerZamanUstte", "ConsoleParam", False)
            End Get
            Set(value As Boolean)
                If LogKullanilabilir() = False Then Exit Property
                RegeditIslemleri.OpsiyonelBoolOrtak("HerZamanUstte", "ConsoleParam", False) = value
            End Set
        End Property

        Friend Shared Property NotepadYaz As Boolean
            Get
                If LogKullanilabilir() = False Then Return False
                Return RegeditIslemleri.OpsiyonelBoolOrtak("NotepadYaz", "ConsoleParam", False)
            End Get
            Set(value As Boolean)
                If LogKullanilabilir() = False Then Exit Property
                RegeditIslemleri.OpsiyonelBoolOrtak("NotepadYaz", "ConsoleParam", False) = value
            End Set
        End Property

#End Region

#Region "Burası formu gösterir.(aç)"

        ''' <summary>
        ''' Stops a second Ac call from starting another viewer while the first is still being
        ''' created; it is cleared when the form is shown or its thread fails.
        ''' </summary>
        Private Shared formAciliyor As Boolean = False
        Public Shared Sub Ac()

            If LogKullanilabilir() = False Then Exit Sub    '--> userinteractive modda mı yada ayarlar yüklendi mi kontrol et.

            If formAciliyor = True Then Exit Sub            '--> Bir seferde iki tane log ekranı acmasın diye
            If AcikMi() = True Then
                'Form zaten açılmış sadece öne getirelim.
                CType(NetLog.Form, Form_NetLog).goster()
                Exit Sub
            End If

            formAciliyor = True

            'Formu Yeni bir Thread Aç
            Dim formBaslat As Threading.ThreadStart = Sub()
                                                         Try
                                                             Dim f As New Form_NetLog
                                                             AddHandler f.Shown, Sub() formAciliyor = False
                                                             Application.Run(f)
                                                         Catch ex As Exception
                                                             formAciliyor = False
                                                         End Try
                                                     End Sub

            Dim yarat_bas As New Threading.Thread(formBaslat)
            ' Windows Forms needs a single-threaded apartment, and the state must be set before
            ' Start.
            yarat_bas.SetApartmentState(Threading.ApartmentState.STA)
            yarat_bas.Start()
        End Sub

#End Region

#Region "Burası form nesnesini Kapatır ama Threadı çalışmaya devam eder."

        Public Shared Sub Kapat()

            If LogKullanilabilir() = False Then Exit Sub    '--> userinteractive modda mı yada ayarlar yüklendi mi kontrol et.
            If AcikMi() = False Then Exit Sub

            ' BeginInvoke runs the close on the viewer's own thread and returns at once, so AcikMi
            ' stays True until that delegate has cleared Form.
            With CType(NetLog.Form, Form_NetLog)
                .BeginInvoke(Sub()
                                 .Close()
                                 .Dispose()
                                 NetLog.Form = Nothing
                             End Sub)
            End With

        End Sub

#End Region

#Region "Temizle"

        Public Shared Sub Temizle()
            If LogKullanilabilir() = False Then Exit Sub
            ' Clearing goes through UIContext like row adds, so it runs on the same thread that
            ' adds rows when a context is set; otherwise it runs on the caller's thread.
            Dim fn = Sub() Dt.Rows.Clear()
            If UIContext IsNot Nothing Then
                UIContext.Post(Sub() fn.Invoke(), Nothing)
            Else
                fn.Invoke()
            End If
        End Sub

#End Region

        Friend Shared Function AcikMi() As Boolean
            If LogKullanilabilir() = False Then Return False
            Return NetLog.Form IsNot Nothing
        End Function

#Region "Loga Kayıt Ekleme İşlemleri"

        Public Shared Sub Uyari(Mesaj As String)
            If LogKullanilabilir() = False Then Exit Sub
            ' StackTrace(1, True) skips this method's own frame so the trace starts at the caller,
            ' and True asks for file and line information.
            LogEkle("W", Date.Now, Mesaj, Nothing, "", New StackTrace(1, True).ToString, Nothing)
        End Sub

        ''' <summary>
        ''' Maps the one-letter type codes to readable text for the file; any other code is written
        ''' as it is.
        ''' </summary>
        Private Shared Function LogTipiAciklama(LogTipi As String) As String
            Select Case LogTipi
                Case "W" : Return "Uyarı"
                Case "I" : Return "Bilgi"
                Case "O" : Return "İşlem Tamam"
                Case "E" : Return "Hata"
                Case "Q" : Return "Sql"
                Case Else : Return LogTipi
            End Select
        End Function

        Public Shared Sub Uyari(Mesaj As String, BaslangicZamani As Date)
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("W", Date.Now, Mesaj, Nothing, SureGetir(BaslangicZamani), New StackTrace(1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Bilgi(Mesaj As String)
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("I", Date.Now, Mesaj, Nothing, "", New StackTrace(1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Bilgi(Mesaj As String, BaslangicZamani As Date)
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("I", Date.Now, Mesaj, Nothing, SureGetir(BaslangicZamani), New StackTrace(1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Okey(Mesaj As String)
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("O", Date.Now, Mesaj, Nothing, "", New StackTrace(1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Okey(Mesaj As String, BaslangicZamani As Date)
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("O", Date.Now, Mesaj, Nothing, SureGetir(BaslangicZamani), New StackTrace(1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Hata(ex As Exception)
            If LogKullanilabilir() = False Then Exit Sub
            ' The trace here comes from the exception rather than the current call, skipping its
            ' first frame; ex must not be Nothing because ex.Message is read.
            LogEkle("E", Date.Now, ex.Message, ex, "", New StackTrace(ex, 1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Hata(ex As Exception, BaslangicZamani As Date)
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("E", Date.Now, ex.Message, ex, SureGetir(BaslangicZamani), New StackTrace(ex, 1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Sql(Sorgu As String)
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("Q", Date.Now, Sorgu, Nothing, "", New StackTrace(1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Sql(Sorgu As String, BaslangicZamani As Date)
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("Q", Date.Now, Sorgu, Nothing, SureGetir(BaslangicZamani), New StackTrace(1, True).ToString, Nothing)
        End Sub

        Public Shared Sub Sql(Sorgu As String, BaslangicZamani As Date, connectionString As String)
            If LogKullanilabilir() = False Then Exit Sub
            ' Only the connection string is attached, so paramListe stays Nothing for this entry.
            LogEkle("Q", Date.Now, Sorgu, Nothing, SureGetir(BaslangicZamani), New StackTrace(1, True).ToString, New clsSqlParam With {
                                                                                                                                   .connectionString = connectionString
                                                                                                                                 })
        End Sub

        Public Shared Sub Sql(Sorgu As String, BaslangicZamani As Date, connectionString As String, sqlParamListe As List(Of SqlClient.SqlParameter))
            If LogKullanilabilir() = False Then Exit Sub
            LogEkle("Q", Date.Now, Sorgu, Nothing, SureGetir(BaslangicZamani), New StackTrace(1, True).ToString, New clsSqlParam With {
                                                                                                                                   .connectionString = connectionString,
                                                                                                                                   .paramListe = sqlParamListe
                                                                                                                                 })
        End Sub

        Friend Shared Function SureGetir(BaslangicZamani As Date) As String
            If LogKullanilabilir() = False Then Return String.Empty
            Dim Sure As String = String.Empty
            ' Date Nothing means no start time and gives an empty Sure; a start 1.5 seconds ago
            ' gives 1,500 ms., with the current culture's group separator.
            If BaslangicZamani <> Nothing Then
                Sure = (Date.Now - BaslangicZamani).TotalMilliseconds.ToString("N0") & " ms."
            End If
            Return Sure
        End Function

#End Region

        ''' <summary>
        ''' Logs the exception, then shows it in a modal form that blocks the caller until closed;
        ''' when logging is unavailable neither happens.
        ''' </summary>
        Public Shared Sub HataGoster(ex As Exception)
            If LogKullanilabilir() = False Then Exit Sub
            Hata(ex)
            Dim HataFormu As New Form_HataGoster(ex)
            HataFormu.ShowDialog()
        End Sub

    End Class

End Module
