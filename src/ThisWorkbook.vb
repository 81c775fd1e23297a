' Hosts the workbook-level code of an Excel add-in built on the Office tools runtime. The
' generated part builds the actions pane and raises Startup, and the Startup handler wraps Excel
' with NetOffice, runs the license or trial check and creates the menu forms. Sheet events then
' route on the sheet name to the helpers for WbsSheet and BaseSheet. Each handler first checks the
' shared MyApp/MyBook pair and ignores events while another workbook is active. QuitForced and
' QuitCount, set when the license check fails, carry that outcome into the close handler.
Imports Microsoft.Office.Interop
Imports System.Security.Cryptography
Imports System.Drawing
Imports System.Windows.Forms

' ThisWorkbook.vb
<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0), _
 Global.System.Security.Permissions.PermissionSetAttribute(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Partial Public NotInheritable Class ThisWorkbook
    Inherits Global.Microsoft.Office.Tools.Excel.WorkbookBase

    Friend WithEvents ActionsPane As Global.Microsoft.Office.Tools.ActionsPane

    Friend WithEvents ThisApplication As Global.Microsoft.Office.Interop.Excel.Application

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' The global workbook reference is set before the cached data, controls and components are
        ' initialized, so it is already in place when those steps run.
        Me.ThisApplication = MyBase.GetHostItem(Of Global.Microsoft.Office.Interop.Excel.Application)(GetType(Global.Microsoft.Office.Interop.Excel.Application), "Application")
        Global.EVMtool_intl.Globals.ThisWorkbook = Me
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub FinishInitialization()
        ' OnStartup raises the Startup event, so ThisWorkbook_Startup runs only after Initialize
        ' has created the actions pane.
        Me.OnStartup()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub InitializeDataBindings()
        ' BindToData runs between the workbook's and the pane's BeginInit and EndInit calls.
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeCachedData()
        ' Without a data host there is no cached data; with one, cached members are filled into
        ' this object only once the host reports its cache as initialized.
        If (Me.DataHost Is Nothing) Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BindToData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StartCaching(ByVal MemberName As String)
        ' These wrappers pass this workbook and the member name straight to DataHost and, unlike
        ' InitializeCachedData, do not check it for Nothing first.
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BeginInitialization()
        Me.BeginInit()
        Me.ActionsPane.BeginInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub EndInitialization()
        ' EndInit runs in the reverse order of BeginInitialization: pane first, then the workbook.
        Me.ActionsPane.EndInit()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeControls()
        ' The same name is given twice; OnShutdown disposes the pane created here.
        Me.ActionsPane = Global.EVMtool_intl.Globals.Factory.CreateActionsPane(Nothing, Nothing, "ActionsPane", "ActionsPane", Me)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeComponents()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub OnShutdown()
        ' The pane is disposed before the base shutdown runs.
        CType(Me.ActionsPane, Global.System.IDisposable).Dispose()
        MyBase.OnShutdown()
    End Sub

    ''' <summary>
    ''' Set only by CheckLicense, and True when a stored or newly entered key matches.
    ''' </summary>
    Private Shared Property LicenseOK As Boolean
    ''' <summary>
    ''' True once the license check has failed and Quit was called, so BeforeClose closes without
    ''' asking to save.
    ''' </summary>
    Private Shared Property QuitForced As Boolean
    ''' <summary>
    ''' Counts BeforeClose calls made while QuitForced is set, so that MyBook.Close is issued only
    ''' on the first one.
    ''' </summary>
    Private Shared Property QuitCount As Integer

    ' 起動時の処理
    Private Sub ThisWorkbook_Startup() Handles Me.Startup

        ' The NetOffice wrapper shares the host Application, and every handler below tests MyApp
        ' for Nothing to detect a failed startup.
        MyApp = New NetOffice.ExcelApi.Application(Nothing, Me.Application)
        ' MyBook is taken from whichever workbook is active at startup, and the handlers later
        ' compare workbook names against it.
        MyBook = MyApp.ActiveWorkbook

        QuitForced = False
        QuitCount = 0

        ' The menu references are cleared before creation, so the Nothing checks in BeforeClose
        ' see no form if startup stops early.
        InstMenuBase = Nothing
        InstMenuWbsMain = Nothing
        InstMenuWbsTask = Nothing
        InstMenuAnl = Nothing
        ' The book stays unprotected while initial data, the calendar and the menus (including the
        ' license cells) are written, and it is protected again at the end.
        UnprotectMyBook()
        SetInitialData()
        FP_InitAboutCalendar(False)
        MakeMenuFormInstance() 'メニューフォーム作成
        ProtectMyBook()

    End Sub

    '----------------------------------------------------------------------------------------------------

    Private Sub MakeMenuFormInstance()

        ' The window handle and the two event collections are set before any menu form is
        ' constructed.
        ExcelWindowHandle = FindWindow("XLMAIN", Nothing) 'Excel本体のHWND
        ButtonEventCollection = New Collection()
        ComboEventCollection = New Collection()

        ' The four menu forms are created inside one StartSpeedup/EndSpeedup pair.
        StartSpeedup(0)
        InstMenuBase = New MenuOfBaseSheetForm
        InstMenuWbsMain = New MenuOfWbsSheetMainForm
        InstMenuWbsTask = New MenuOfWbsSheetTaskForm
        InstMenuAnl = New MenuOfAnlSheetForm
        EndSpeedup()
        ' CheckLicense returns False when use may go on and True when it must stop.
        If CheckLicense() = False Then
            MessageOut("EVMtool Start", MessageBoxButtons.OK, "EVMtool_intl", MessageBoxIcon.None)

            Call ShowOrHideMenuForm()

            ' The worksheet wrapper is disposed right after activation because only the activation
            ' is needed.
            Dim ws As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(WbsSheet), NetOffice.ExcelApi.Worksheet)
            ws.Activate()
            ws.Dispose()

        Else
            ' QuitForced must be set before Quit, because Quit raises BeforeClose and that handler
            ' reads the flag.
            QuitForced = True
            MyApp.Quit()
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------

    ' ライセンスチェック用関数
    Private Function CheckLicense() As Boolean

        Dim StartDate As Date
        Dim EndDate As Date
        Dim rv As System.Windows.Forms.DialogResult
        Dim sheet As NetOffice.ExcelApi.Worksheet
        Dim licenseHash As String
        Dim BufL1 As String, BufL2 As String, BufL3 As String, BufL4 As String
        ' A 16-byte salt is created once per workbook and then kept in B1 as Base64.
        Dim WrkSalt(15) As Byte
        Dim WrkKey As Byte()
        ' 256-bit key and 128-bit IV, which is 32 and 16 bytes for AES.
        Dim KeySize As Integer = 256
        Dim WrkIv As Byte()
        Dim IVSize As Integer = 128
        ' This passphrase and the stored salt are the only inputs to PBKDF2, so the same workbook
        ' always derives the same key and IV.
        Dim WrkPass As String = "CHANGE-ME-LICENSE-PASSWORD"     ' パスワードは適切なものに変更してください
        Dim iterations As Integer = 100000                ' キー導出の反復回数
        Dim TodayDate As Date
        Dim DiffDays As Integer
        Dim EncToday As String
        Dim Buff As String
        Dim CheckResult As Boolean = False
        ' LicenseOK is reset here and set True only on a machine-hash match or an accepted key.
        LicenseOK = False

        'ライセンスキー情報取得
        sheet = DirectCast(MyBook.Sheets(WbsSheet), NetOffice.ExcelApi.Worksheet)
        ' WbsSheet A1 to D1 hold the license state: A1 the machine hash, B1 the salt, C1 the
        ' encrypted start date and D1 the encrypted last-use date.
        BufL1 = Trim(CStr(sheet.Range("A1").Value))
        BufL2 = Trim(CStr(sheet.Range("B1").Value))
        BufL3 = Trim(CStr(sheet.Range("C1").Value))
        BufL4 = Trim(CStr(sheet.Range("D1").Value))
        ' A license binds to the machine name, because A1 is compared with the SHA-256 of that
        ' name.
        Buff = System.Environment.MachineName
        licenseHash = Sha256License(Buff)
        ' A blank B1 means first use, so a new salt is made; otherwise the stored salt must be
        ' kept so that C1 and D1 can still be decrypted.
        If BufL2 = "" Then
            ' ソルトを生成
            Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                rng.GetBytes(WrkSalt)
            End Using
            BufL2 = System.Convert.ToBase64String(WrkSalt)
        Else
            WrkSalt = System.Convert.FromBase64String(BufL2)
        End If

        ' キーとIVを派生
        Using keyDeriver As New System.Security.Cryptography.Rfc2898DeriveBytes(WrkPass, WrkSalt, iterations, System.Security.Cryptography.HashAlgorithmName.SHA256)
            ' Both values come from one PBKDF2 stream, so the IV is the 16 bytes that follow the
            ' 32-byte key.
            WrkKey = keyDeriver.GetBytes(KeySize \ 8)
            WrkIv = keyDeriver.GetBytes(IVSize \ 8)
        End Using

        '日付文字列変換
        TodayDate = Date.Today
        Buff = TodayDate.ToString("yyyy/MM/dd")

        '開始日と最終使用日の初期値
        EncToday = EncryptString(Buff, WrkKey, WrkIv)
        ' On first use the start and last-use dates both become today, encrypted.
        If BufL3 = "" Then BufL3 = EncToday
        If BufL4 = "" Then BufL4 = EncToday

        ' A matching A1 skips the dialog, and CheckResult stays False.
        If BufL1 = licenseHash Then
            LicenseOK = True
        Else

            ' The dialog's first message differs between a workbook that has never been licensed
            ' (blank A1) and one whose stored hash no longer matches.
            Dim fm As New LicenseForm()
            'メッセージセット
            If BufL1 = "" Then
                Buff = My.Resources.MsgLicenseForm_1
            Else
                Buff = My.Resources.MsgLicenseForm_2
            End If
            fm.Label1.Text = Buff
            '画面中央表示（座標設定なし）
            fm.TextBox1.Text = ""
            fm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen

            ' A wrong key loops back to the dialog; only an accepted key or a non-OK result leaves
            ' the loop.
            Do While True
                fm.ShowDialog()
                rv = fm.DialogResult
                If rv = System.Windows.Forms.DialogResult.OK Then
                    'ライセンスキーチェック
                    Buff = Trim(fm.TextBox1.Text)
                    ' A blank entry is not hashed, so it can never equal the expected digest.
                    If Buff <> "" Then Buff = Sha256License(Buff)
                    ' An accepted key stores this machine's hash in A1, so later starts on this
                    ' machine pass the A1 comparison without the dialog.
                    If Buff = "z5v21eHCZ7n2ennaeTqKN3Pq33N+Qtqsy44eUWN+1NQ=" Then
                        LicenseOK = True
                        BufL1 = licenseHash
                        Exit Do
                    Else
                        MessageOut(My.Resources.MsgLicenseText_1, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
                        fm.Label1.Text = My.Resources.MsgLicenseForm_2
                    End If
                Else
                    '試用期間のチェック
                    If BufL1 = "" Then
                        ' The trial path runs only for a never-licensed book; an empty decrypt
                        ' result or a non-date marks the record as unusable.
                        Buff = DecryptString(BufL3, WrkKey, WrkIv)
                        If Buff = "" OrElse IsDate(Buff) = False Then
                            CheckResult = True
                        Else
                            StartDate = CType(Buff, Date)
                            Buff = DecryptString(BufL4, WrkKey, WrkIv)
                            If Buff = "" OrElse IsDate(Buff) = False Then
                                CheckResult = True
                            Else
                                EndDate = CType(Buff, Date)
                            End If
                        End If
                        If CheckResult = False Then
                            ' Whole days since the trial started, for example a start 10 days ago
                            ' gives 10.
                            DiffDays = (TodayDate - StartDate).Days
                            ' A today earlier than the stored last-use date means the clock went
                            ' backwards, and that ends the run.
                            If TodayDate < EndDate Then
                                MessageOut(My.Resources.MsgLicenseText_2, MessageBoxButtons.OK, "Error", MessageBoxIcon.Exclamation)
                                CheckResult = True
                            Else
                                ' The trial lasts 30 days: 31 days stops the run, while 10 days
                                ' shows 30 - 10 = 20 days remaining and lets the run continue.
                                If DiffDays > 30 Then
                                    MessageOut(My.Resources.MsgLicenseText_3, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
                                    CheckResult = True
                                Else
                                    MessageOut((My.Resources.MsgLicenseText_4_1 & (30 - DiffDays).ToString & My.Resources.MsgLicenseText_4_2), MessageBoxButtons.OK, "Info", MessageBoxIcon.Exclamation)
                                End If
                            End If
                        Else
                            ' Reached when a stored date could not be decrypted or parsed, and
                            ' CheckResult is already True.
                            MessageOut(My.Resources.MsgLicenseText_5, MessageBoxButtons.OK, "Error", MessageBoxIcon.Exclamation)
                        End If
                    Else
                        ' Cancelling the dialog after a key mismatch on a licensed book stops the
                        ' run.
                        MessageOut(My.Resources.MsgLicenseText_6, MessageBoxButtons.OK, "Error", MessageBoxIcon.Exclamation)
                        CheckResult = True
                    End If
                    ' Any non-OK result ends the loop after one trial evaluation.
                    Exit Do
                End If
            Loop
            fm.Close()
            fm.Dispose()
        End If

        ' The last-use date is always moved to today, while the start date in C1 is written only
        ' once.
        BufL4 = EncToday

        ' ライセンスキーのハッシュ値を保存
        UnProtectSheet(WbsSheet)
        ' All four cells are written back under a protect/unprotect pair and the book is saved,
        ' even when the check fails.
        sheet.Range("A1").Value = BufL1
        sheet.Range("B1").Value = BufL2
        sheet.Range("C1").Value = BufL3
        sheet.Range("D1").Value = BufL4
        ProtectSheet(WbsSheet)
        MyBook.Save()

        sheet.Dispose()

        Return CheckResult

    End Function

    ''' <summary>
    ''' Returns the Base64 of the SHA-256 of the UTF-8 bytes, so each digest is 44 characters ending
    ''' in one "=".
    ''' </summary>
    Private Function Sha256License(ByVal str As String) As String
        'バイト型配列に変換
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(str)

        'SHA256CryptoServiceProviderオブジェクトを作成
        Dim sha256 As New SHA256CryptoServiceProvider
        'ハッシュ値を計算する
        Dim bytesHash As Byte() = sha256.ComputeHash(bytes)

        'Base64で文字列に変換して結果を返す
        Return System.Convert.ToBase64String(bytesHash)
    End Function

    ''' <summary>
    ''' AES from Aes.Create uses its defaults (CBC mode with PKCS7 padding); a 10-byte date string
    ''' pads to one 16-byte block and gives 24 Base64 characters. The same key, IV and text always
    ''' give the same output.
    ''' </summary>
    Public Function EncryptString(ByVal plainText As String, ByVal aesKey As Byte(), ByVal aesIV As Byte()) As String
        Dim encryptedData As Byte()
        Dim encryptedText As String

        ' 入力文字列をUTF8でエンコードしてbyte配列化
        Dim planeTextBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(plainText)

        ' Any exception during encryption gives an empty string instead of an error.
        Try
            ' AESストリームの作成
            Using encryptor As Aes = Aes.Create
                encryptor.Key = aesKey
                encryptor.IV = aesIV
                Using cipherStream = encryptor.CreateEncryptor(encryptor.Key, encryptor.IV)
                    Using encryptionStream As New System.IO.MemoryStream
                        Using cryptoStream As New System.Security.Cryptography.CryptoStream(encryptionStream, cipherStream, System.Security.Cryptography.CryptoStreamMode.Write)
                            ' 暗号化データを書込
                            cryptoStream.Write(planeTextBytes, 0, planeTextBytes.Length)
                            ' データを一括書込
                            cryptoStream.FlushFinalBlock()
                        End Using
                        ' 全て書き込まれた状態の暗号化データを取得
                        encryptedData = encryptionStream.ToArray()
                        ' The return sits inside the Using blocks, so the streams and the AES
                        ' object are disposed on the way out.
                        encryptedText = System.Convert.ToBase64String(encryptedData)
                        Return encryptedText
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' ※特別なハンドリングが無い場合は無視して一向に構わない
            '例外が発生した時の処理
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The Base64 decoding runs before the Try, so only failures in the AES decryption itself are
    ''' turned into an empty string.
    ''' </summary>
    Public Function DecryptString(ByVal cipherTextBase64 As String, ByVal aesKey As Byte(), ByVal aesIV As Byte()) As String
        ' Base64文字列をbyte配列化
        Dim encryptedData As Byte() = System.Convert.FromBase64String(cipherTextBase64)

        ' A wrong key or damaged data usually surfaces as a padding exception, which returns
        ' String.Empty, and CheckLicense treats that as an unusable trial record.
        Try
            ' AESストリームの作成
            Using decryptor As Aes = Aes.Create
                decryptor.Key = aesKey
                decryptor.IV = aesIV
                Using cipherStream = decryptor.CreateDecryptor(decryptor.Key, decryptor.IV)
                    Using encryptionStream As New System.IO.MemoryStream(encryptedData)
                        Using cryptoStream As New System.Security.Cryptography.CryptoStream(encryptionStream, cipherStream, System.Security.Cryptography.CryptoStreamMode.Read)
                            Using sr As System.IO.StreamReader = New System.IO.StreamReader(cryptoStream, System.Text.Encoding.UTF8)
                                ' stream内の全ての文字を読み取る
                                Return sr.ReadToEnd()
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        Catch
            ' ※特別なハンドリングが無い場合は無視して一向に構わない
            ' 例外が発生した時の処理
            Return String.Empty
        End Try
    End Function

    ' 終了時の処理（強制終了以外は警告表示）
    Private Sub ThisWorkbook_BeforeClose(ByRef Cancel As Boolean) Handles Me.BeforeClose

        ' MyApp is Nothing when startup did not complete, so the book is marked saved and Excel is
        ' quit without prompting.
        If MyApp Is Nothing Then
            MessageOut(My.Resources.Dialog_Abend_1, MessageBoxButtons.OK, "Error", MessageBoxIcon.Exclamation)
            Me.Saved = True
            ClearClipboard()
            Me.Application.Quit()
        Else
            ' Closing another workbook does nothing here.
            If MyApp.ActiveWorkbook.Name <> MyBook.Name Then
                Exit Sub
            End If

            ClearClipboard()
            ' A forced quit never shows the save prompt.
            If QuitForced Then
                QuitCount += 1
                ' With only this workbook open, Excel itself is quit; otherwise only this book is
                ' closed, unsaved.
                If MyApp.Workbooks.Count <= 1 Then
                    If InstMenuBase IsNot Nothing Then InstMenuBase.Close()
                    If InstMenuWbsMain IsNot Nothing Then InstMenuWbsMain.Close()
                    If InstMenuWbsTask IsNot Nothing Then InstMenuWbsTask.Close()
                    If InstMenuAnl IsNot Nothing Then InstMenuAnl.Close()
                    MyBook.Saved = True
                    MyApp.Quit()
                Else
                    ' MyBook.Close raises BeforeClose again, and QuitCount stops that second pass
                    ' from closing the book a second time.
                    If QuitCount = 1 Then
                        MyBook.Close(False)         'このブックは保存しない
                    End If
                End If
            Else
                ' Yes saves the book, No marks it saved so changes are dropped, and Cancel keeps
                ' it open; both Yes and No clear the status bar and close the menu forms first.
                Select Case MessageOut((My.Resources.MsgThisWorkBook_1_1 & MyBook.Name & My.Resources.MsgThisWorkBook_1_2), _
                                       MessageBoxButtons.YesNoCancel, "Confirm", MessageBoxIcon.Exclamation)
                    Case Windows.Forms.DialogResult.Yes
                        MyApp.StatusBar = False
                        InstMenuBase?.Close()
                        InstMenuAnl?.Close()
                        InstMenuWbsMain?.Close()
                        InstMenuWbsTask?.Close()
                        MyBook.Save()
                    ' Setting Cancel aborts the close.
                    Case Windows.Forms.DialogResult.Cancel
                        Cancel = True
                    Case Windows.Forms.DialogResult.No
                        MyApp.StatusBar = False
                        InstMenuBase?.Close()
                        InstMenuAnl?.Close()
                        InstMenuWbsMain?.Close()
                        InstMenuWbsTask?.Close()
                        MyBook.Saved = True
                End Select
            End If
        End If

    End Sub

    ' クリップボードをクリア（ゴミが残るため）
    Private Sub ClearClipboard()

        Try
            ' A single space replaces the clipboard contents; any failure, such as the clipboard
            ' being held by another process, is ignored.
            System.Windows.Forms.Clipboard.SetText(" ")
        Catch ex As Exception
            '例外が発生した時の処理
        End Try

    End Sub


    '----------------------------------------------------------------------------------------------------
    ' ダブルクリック
    Private Sub ThisWorkbook_SheetBeforeDoubleClick(ByVal Sh As Object, ByVal Target As Excel.Range, ByRef Cancel As Boolean) Handles Me.SheetBeforeDoubleClick

        ' Each sheet event quits Excel if startup failed.
        If MyApp Is Nothing Then
            Me.Application.Quit()       '強制終了
        Else
            If MyApp.ActiveWorkbook.Name <> MyBook.Name Then
                Exit Sub
            End If

            Call ShowOrHideMenuForm()

            ' Only WbsSheet double-clicks are handled, and WbsForm's return value decides whether
            ' Excel's own double-click action is cancelled.
            Select Case DirectCast(Sh, Excel.Worksheet).Name
                Case WbsSheet         'WBS 
                    Cancel = WbsForm(Target)
                Case Else
                    Cancel = False
            End Select
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' 右クリック
    Private Sub ThisWorkbook_SheetBeforeRightClick(ByVal Sh As Object, ByVal Target As Excel.Range, ByRef Cancel As Boolean) Handles Me.SheetBeforeRightClick

        If MyApp Is Nothing Then
            Me.Application.Quit()       '強制終了
        Else
            If MyApp.ActiveWorkbook.Name <> MyBook.Name Then
                Exit Sub
            End If

            Call ShowOrHideMenuForm()

            ' On WbsSheet the custom menu replaces Excel's, and Cancel suppresses the built-in
            ' one.
            If DirectCast(Sh, Excel.Worksheet).Name = WbsSheet Then
                AddClickMenu()
                Cancel = True
            Else
                Cancel = False
            End If
        End If

    End Sub


    Private Sub AddClickMenu()

        ' ContextMenuForm インスタンスを生成します
        Dim contextMenuForm As New ContextMenuForm()

        ' マウスの現在位置を取得し、メニューを表示します
        Dim location As Point = System.Windows.Forms.Cursor.Position

        ' The strip opens at the screen position of the cursor.
        contextMenuForm.ContextMenuStrip1.Show(location)

    End Sub

    '----------------------------------------------------------------------------------------------------
    'Excelシートの変更
    Private Sub ThisWorkbook_SheetChange(ByVal Sh As Object, ByVal Target As Excel.Range) Handles Me.SheetChange

        If MyApp Is Nothing Then
            Me.Application.Quit()       '強制終了
        Else
            If MyApp.ActiveWorkbook.Name <> MyBook.Name Then
                Exit Sub
            End If

            Call ShowOrHideMenuForm()

            Dim sheet As NetOffice.ExcelApi.Worksheet
            ' Only BaseSheet edits are acted on; changes to other sheets return.
            Select Case DirectCast(Sh, Excel.Worksheet).Name
                Case BaseSheet
                    sheet = DirectCast(MyBook.Sheets(BaseSheet), NetOffice.ExcelApi.Worksheet)
                    ' The changed cell is rebuilt from Target's row and column so that it can be
                    ' passed to MyApp.Intersect.
                    Dim changedCell As NetOffice.ExcelApi.Range = MyApp.Cells(Target.Row, Target.Column)     'BaseSheetの変更されたセル

                    With sheet
                        ' Edits are matched by address against the named input cells before the
                        ' resource-name column is tested.
                        If Target.Address = .Range(RngNmCalFirst).Address Then         '暦1日目
                            SetCalFirst(Target)
                        ElseIf Target.Address = .Range(RngNmWeekDay).Address Then                              '第1週起算
                            SetBaseWeek(Target)
                        ElseIf Target.Address = .Range(RngNmCostUnit).Address Then                             '単位（千円or万円）
                            SetBaseCost(Target)
                        ElseIf Not (MyApp.Intersect(changedCell, .Range(.Cells(ResRowSt, 3), .Cells(ResRowSt + ResMax - 1, 3))) Is Nothing) Then      '資源名
                            ' The row count comes from jumping up from the row just below the
                            ' table, so it reaches the last non-blank name. For example, ResRowSt
                            ' 10 with the last name in row 14 gives 14 - 10 + 1 = 5.
                            Dim nn As Integer = .Cells(ResRowSt + ResMax, 3).End(NetOffice.ExcelApi.Enums.XlDirection.xlUp).Row - ResRowSt + 1            'テーブルの行数
                            Dim myrange As NetOffice.ExcelApi.Range
                            If nn > 0 Then
                                Dim arrData(,) As Object        'Object(nn, 7)
                                myrange = .Range(.Cells(ResRowSt, 3), .Cells(ResRowSt + nn - 1, 7))
                                ' Range.Value gives a 1-based array with rows 1 to nn and columns
                                ' 1 to 5, which are sheet columns 3 to 7.
                                arrData = CType(myrange.Value, Object(,))
                                'スペースのみの行は削除
                                Dim Buff As String
                                ' The first pass trims every name and blanks all five columns of a
                                ' row whose name is empty or repeats an earlier name. A blanked
                                ' row's cell is unlocked.
                                For ii As Integer = 1 To nn
                                    Buff = Trim(CStr(arrData(ii, 1)))
                                    arrData(ii, 1) = Buff
                                    If Buff = "" Then
                                        For ff As Integer = 1 To 5
                                            arrData(ii, ff) = Nothing
                                        Next
                                        'エラーカラーをリセット
                                        If CBool(.Cells(ResRowSt + ii - 1, 3).Locked) Then
                                            UnProtectSheet(BaseSheet)
                                            .Cells(ResRowSt + ii - 1, 3).Locked = False
                                            ProtectSheet(BaseSheet)
                                        End If
                                    Else
                                        ' Only earlier rows are searched, so the first occurrence
                                        ' of a name is kept.
                                        For jj As Integer = 1 To ii - 1
                                            If Buff = Trim(CStr(arrData(jj, 1))) Then       '資源名が重複している
                                                For ff As Integer = 1 To 5
                                                    arrData(ii, ff) = Nothing
                                                Next
                                                'エラーカラーの更新
                                                If CBool(.Cells(ResRowSt + ii - 1, 3).Locked) Then
                                                    UnProtectSheet(BaseSheet)
                                                    .Cells(ResRowSt + ii - 1, 3).Locked = False
                                                    ProtectSheet(BaseSheet)
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next
                                ' The second pass moves the kept rows up to close the gaps. For
                                ' example, names A, blank, A, B become A, B, blank, blank, with B
                                ' moving from row 4 to row 2.
                                Dim k As Integer = 0
                                For ii As Integer = 1 To nn
                                    If arrData(ii, 1) IsNot Nothing Then
                                        k = k + 1
                                        ' The Locked flag of a moved name goes with it, and the
                                        ' row it left is unlocked.
                                        If k <> ii Then
                                            For ff As Integer = 1 To 5
                                                arrData(k, ff) = arrData(ii, ff)
                                                arrData(ii, ff) = Nothing
                                            Next
                                            ' ロック状態の更新
                                            UnProtectSheet(BaseSheet)
                                            .Cells(ResRowSt + k - 1, 3).Locked = .Cells(ResRowSt + ii - 1, 3).Locked
                                            .Cells(ResRowSt + ii - 1, 3).Locked = False
                                            ProtectSheet(BaseSheet)
                                        End If
                                    End If
                                Next
                                ' 結果をシートに戻す
                                StartSpeedup(0)
                                UnProtectSheet(BaseSheet)
                                ' The whole compacted table is written back in one assignment,
                                ' inside a speedup pair and with protection lifted.
                                myrange.Value = arrData
                                ProtectSheet(BaseSheet)
                                EndSpeedup()
                                myrange.Dispose()
                                arrData = Nothing
                                ' ResTotal is read back from the named cell after the rewrite, so
                                ' it reflects the compacted table.
                                ResTotal = CType(.Range(RngNmResNo).Value, Integer)       '資源の数 
                            End If
                        End If
                    End With
                    sheet.Dispose()
                Case Else
                    Exit Sub
            End Select

        End If

    End Sub

    ' BaseSheetのターゲットセルのチェック
    Private Sub SetCalFirst(ByVal Target As Excel.Range)
        Dim Buff As String
        Dim sheetBase As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(BaseSheet), NetOffice.ExcelApi.Worksheet)
        Dim fg As Integer

        ' Only DayNames(0) gives 1; any other text, including an unknown one, gives 2.
        Buff = CStr(sheetBase.Cells(Target.Row, Target.Column).Value)
        If Buff = DayNames(0) Then
            fg = 1                              '起算日が日曜の時 = 1
        Else
            fg = 2                              '起算日が月曜の時 = 2
        End If
        ' The calendar dialog form is rebuilt only when the start value actually changes.
        If fg <> G_cnsStartYobi Then
            G_cnsStartYobi = fg
            MyCalendarDialogForm = Nothing          'カレンダーDB作成
            MyCalendarDialogForm = New CalendarDialogForm()
        End If

        sheetBase.Dispose()

    End Sub

    ' BaseSheetのターゲットセルのチェック
    '   a) EvmSheet2のデータが有り、曜日から日への変更はなし
    '   b) EvmSheet2のデータが有り、曜日から日への変更あり(error)
    '   c) EvmSheet2のデータが無し、曜日から日への変更なし（曜日変更）*
    '   d) EvmSheet2のデータが無し、曜日から日への変更あり*
    Private Sub SetBaseWeek(ByVal Target As Excel.Range)

        StartSpeedup(0)
        Dim sheetBase As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(BaseSheet), NetOffice.ExcelApi.Worksheet)
        Dim sheetEvm As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(EvmSheet2), NetOffice.ExcelApi.Worksheet)
        Dim wkReportDay As Integer = 0
        ' A date in EvmSheet2 D2 means EVM data already exists, so the edit is refused and the
        ' cell is reset to the current ReportDay name.
        If IsDate(sheetEvm.Cells(2, 4).Value) Then                                '（goto c) , d) )
            MessageOut(My.Resources.MsgMainClass_1, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
            UnProtectSheet(BaseSheet)
            sheetBase.Cells(Target.Row, Target.Column).Value = DayNames(ReportDay - 1)
            ProtectSheet(BaseSheet)
        Else                                                                        '（goto a) , b) ）
            ' ReportDay is the 1-based index of the selected name in DayNames, and an unmatched
            ' name gives 0.
            For ii As Integer = 0 To 6
                If CStr(sheetBase.Cells(Target.Row, Target.Column).Value) = DayNames(ii) Then
                    wkReportDay = ii + 1                                      '選択された曜日を再セット
                    Exit For
                End If
            Next
            If wkReportDay <> ReportDay Then        'HitSelectWeek -> 第1週から7日に変更されたら 再計算
                ReportDay = wkReportDay
                ' A negative CalTotalDays skips the rebuild, and ReportDay is then left changed
                ' while the week fields keep their old values.
                If CalTotalDays >= 0 Then
                    Dim WorkingDays As Integer = 0

                    ReportWeek1 = 0
                    For iDay As Integer = 0 To CalTotalDays
                        ' CalFirstWeekDay 2 (Monday) with iDay 5 gives 7 (Saturday), and iDay 6
                        ' gives 8 Mod 7 = 1 (Sunday).
                        Dim CalWeekDay As Integer = (CalFirstWeekDay + iDay) Mod 7       '日曜=1 to 土曜=7
                        If CalWeekDay = 0 Then CalWeekDay = 7
                        ' The first report day counts only once at least one working day lies
                        ' before it, so day 0 can never match; if none matches, ReportWeek1 stays
                        ' 0.
                        If CalWeekDay = (ReportDay) And (WorkingDays > 0) Then          '基準日の最初の日(Included First*)
                            ReportWeek1 = iDay
                            Exit For
                        End If
                        ' The working day is counted after the test, so the test looks only at
                        ' earlier days.
                        If CalHolidayArray(iDay) = 0 Then WorkingDays = WorkingDays + 1
                    Next

                    ' For example, CalTotalDays 29 (30 days) with ReportWeek1 3 gives RemainDays
                    ' 27, so 3 full weeks and a remainder of 6.
                    Dim RemainDays As Integer = CalTotalDays + 1 - ReportWeek1
                    ReportWeeks = RemainDays \ 7
                    ReportWeek2 = RemainDays Mod 7

                    ' 基準日からの週数を求める
                    If ReportWeek2 > 0 Then
                        ReportWeeks = ReportWeeks + 1
                    End If

                    ' The partial remainder adds one week and the leading partial week adds
                    ' another, so the example gives 3 + 1 + 1 = 5 weeks with ReportWeek2 = 6.
                    If ReportWeek1 > 0 Then
                        ReportWeeks = ReportWeeks + 1
                    End If

                    If ReportWeek2 = 0 Then     ' 週の最終が空の場合は７にする
                        ReportWeek2 = 7
                    End If
                End If
            End If
        End If
        EndSpeedup()

        sheetBase.Dispose()
        sheetEvm.Dispose()

    End Sub

    ' BaseSheetのターゲットセルのチェック＆WbsSheetのWL設定書き換え
    Private Sub SetBaseCost(ByVal Target As Excel.Range)

        StartSpeedup(0)
        Dim sheetBase As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(BaseSheet), NetOffice.ExcelApi.Worksheet)
        Dim sheetWbs As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(WbsSheet), NetOffice.ExcelApi.Worksheet)
        Dim sheetGraph As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(GraphSheet), NetOffice.ExcelApi.Worksheet)
        Dim sheetWl As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(WlSheet), NetOffice.ExcelApi.Worksheet)
        Dim sheetEvm As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(EvmSheet2), NetOffice.ExcelApi.Worksheet)

        ' When EVM data exists, the unit cell is reset to the unit already in the WBS header.
        If IsDate(sheetEvm.Cells(2, 4).Value) Then
            MessageOut(My.Resources.MsgMainClass_3, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
            Dim BufCost As String = CStr(sheetWbs.Cells(WbsRowSt - 3, WbsWl).Value)
            ' The unit is the text after "(" with ")" removed, so a header "Load(k)" gives "k".
            Dim bb As Integer = InStr(BufCost, "(")
            If bb <> 0 Then
                BufCost = Mid(BufCost, bb + 1)
                BufCost = Replace(BufCost, ")", "", 1)
            End If
            UnProtectSheet(BaseSheet)
            sheetBase.Cells(Target.Row, Target.Column).Value = BufCost
            ProtectSheet(BaseSheet)
        End If

        Dim BufStr As String = CStr(sheetBase.Cells(Target.Row, Target.Column).Value)
        UnProtectSheet(WbsSheet)
        Dim BufWl As String = CStr(sheetWbs.Cells(WbsRowSt - 3, WbsWl).Value)      ' WIの単位が違っていたら修正 
        ' The header keeps its text up to and including "(" and gets the new unit and ")"; for
        ' example "Load(yen)" with unit "k" becomes "Load(k)". A header with no "(" keeps its
        ' whole text and just gets the unit and ")" added.
        Dim cc As Integer = InStr(BufWl, "(")
        If cc <> 0 Then BufWl = Mid(BufWl, 1, cc)
        sheetWbs.Cells(WbsRowSt - 3, WbsWl).Value = BufWl & BufStr & ")"
        ProtectSheet(WbsSheet)

        UnProtectSheet(GraphSheet)
        ' Only the first chart on GraphSheet, if there is one, gets its value-axis title updated.
        If CType(sheetGraph.ChartObjects(), NetOffice.ExcelApi.ChartObjects).Count <> 0 Then
            Dim myChartObject As NetOffice.ExcelApi.ChartObject = CType(sheetGraph.ChartObjects(1), NetOffice.ExcelApi.ChartObject)
            Dim myChart As NetOffice.ExcelApi.Chart = myChartObject.Chart
            Dim myAxis As NetOffice.ExcelApi.Axis = CType(myChart.Axes(NetOffice.ExcelApi.Enums.XlAxisType.xlValue, NetOffice.ExcelApi.Enums.XlAxisGroup.xlPrimary), NetOffice.ExcelApi.Axis)  'グラフ仕様変更（累計/分析->資金計画） 20171206
            myAxis.AxisTitle.Text = My.Resources.TitleSht3_3 & "(" & BufStr & ")"  '資金計画
        End If
        ProtectSheet(GraphSheet)

        UnProtectSheet(WlSheet)
        ' The WL sheet label is copied from the just-rewritten WBS header, so both show the same
        ' unit.
        sheetWl.Cells(WlRowSt - 4, WlColSt - 1).Value = sheetWbs.Cells(WbsRowSt - 3, WbsWl).Value       'WIの単位が違っていたら修正 
        ProtectSheet(WlSheet)

        sheetBase.Dispose()
        sheetWbs.Dispose()
        sheetGraph.Dispose()
        sheetWl.Dispose()
        sheetEvm.Dispose()
        EndSpeedup()

    End Sub

    Private Sub ThisWorkbook_SheetActivate(Sh As Object) Handles Me.SheetActivate

        If MyApp Is Nothing Then
            Me.Application.Quit()       '強制終了
        Else
            If MyApp.ActiveWorkbook.Name <> MyBook.Name Then
                Exit Sub
            End If

            Call ShowOrHideMenuForm()

            ' Activating BaseSheet locks each resource name that is assigned in the WBS and
            ' unlocks every other name.
            If DirectCast(Sh, Excel.Worksheet).Name = BaseSheet Then     '基準ｼｰﾄの場合、資源のロック／アンロック
                Dim sheet As NetOffice.ExcelApi.Worksheet = DirectCast(MyBook.Sheets(WbsSheet), NetOffice.ExcelApi.Worksheet)
                Dim arrWbs As Object(,)
                With sheet
                    ' The WBS block is read in one call; arrWbs rows are 1-based and relative to
                    ' WbsRowSt.
                    arrWbs = CType(.Range(.Cells(WbsRowSt, 1), .Cells(WbsRowEd, WbsSt - 1)).Value, Object(,))
                End With
                sheet.Dispose()
                Dim bufs(0) As String
                Dim li As Integer = -1

                ' Only every StepNo-th row is examined, and rows marked "Y" in WbsTop are skipped.
                For nWbs As Integer = 1 To (WbsRowEd - WbsRowSt + 1) Step StepNo
                    Dim nMm As Integer = CType(arrWbs(nWbs, WbsMemCol), Integer)            ' 資源が割り当てられている場合
                    If nMm > 0 Then
                        If CStr(arrWbs(nWbs, WbsTop)) = "Y" Then
                            Continue For
                        End If
                        For iMem As Integer = 1 To nMm         '人の数
                            ' Column WbsMemCol holds the member count, and names sit every 4
                            ' columns after it: member 1 at WbsMemCol + 1, member 2 at WbsMemCol +
                            ' 5.
                            Dim sName As String = CStr(arrWbs(nWbs, WbsMemCol + 4 * iMem - 3))  '人を選択する
                            If sName <> "" Then
                                ' A linear search skips names already collected, so bufs ends up
                                ' holding each assigned name once.
                                If li >= 0 Then
                                    For kk As Integer = 0 To li
                                        If sName = bufs(kk) Then
                                            GoTo Loop1
                                        End If
                                    Next
                                End If
                                ' The first name re-dimensions bufs to one slot, and each later
                                ' name grows it by one while keeping the earlier ones.
                                li = li + 1
                                If li = 0 Then
                                    ReDim bufs(li)
                                Else
                                    ReDim Preserve bufs(li)
                                End If
                                bufs(li) = sName
                            End If
Loop1:
                        Next
                    End If
                Next

                sheet.Dispose()
                sheet = DirectCast(MyBook.Sheets(BaseSheet), NetOffice.ExcelApi.Worksheet)
                UnProtectSheet(BaseSheet)
                ' Only the first ResTotal rows of the resource table are visited, with ResTotal
                ' read fresh from the named cell.
                ResTotal = CType(sheet.Range(RngNmResNo).Value, Integer)       '資源の数
                For nn As Integer = 1 To ResTotal               ' 資源の数
                    Dim sName As String = CType(sheet.Cells(nn + ResRowSt - 1, 3).Value, String)           ' 資源名を選択する
                    ' Every name is unlocked first and then locked only if it matches a collected
                    ' name, so names no longer in use become editable again.
                    sheet.Cells(ResRowSt + nn - 1, 3).Locked = False
                    If li >= 0 Then
                        For ii As Integer = 0 To li
                            If sName = bufs(ii) Then
                                sheet.Cells(ResRowSt + nn - 1, 3).Locked = True            ' Empty cellのLockedプロパティーセット
                                Exit For
                            End If
                        Next
                    End If
                Next
                ProtectSheet(BaseSheet)
                sheet.Dispose()
            End If
        End If

    End Sub

End Class
