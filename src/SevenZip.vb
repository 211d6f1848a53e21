' Wraps the native 7-zip32.dll archiver to extract and create archives by building command lines
' for its command entry point. Each public deCompress7Z or Compress7Z overload forwards to a
' private _Main routine. That routine first connects to a network share when the path contains a
' double backslash. It then calls Load to bind the DLL exports into shared delegates, refuses to
' run while GetRunning reports the DLL busy, runs the command, and releases the module through
' Dispose. Extraction also lists the archive entries with OpenArchive, FindFirst, FindNext and
' CloseArchive before it extracts. A failure returns False, with an optional message box built
' from the shared error-code tables.
Imports System.Runtime.InteropServices
Imports FileZipper.SevenZip.SevinZipType

Public Class SevenZip
#Region "sevenZipCS"
#Region "Structures"

    ''' <summary>
    ''' Per-entry record that FindFirst and FindNext fill. It is a class with sequential layout, so
    ''' passing it ByVal with In and Out sends a pointer to one block and copies the DLL's writes
    ''' back into the same object. Field order and sizes must therefore match the native layout. The
    ''' string fields are fixed inline buffers; szFileName holds MY_MAX_PATH + 1 = 513 characters,
    ''' terminator included.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Class INDIVIDUALINFO
        Public dwOriginalSize As Integer = 0
        Public dwCompressedSize As Integer = 0
        Public dwCRC As Integer = 0
        Public uFlag As Integer = 0
        Public uOSType As Integer = 0
        Public wRatio As Short = 0
        ''' <summary>
        ''' wDate and wTime hold the packed DOS date and time that ConvDateTime turns into a
        ''' SYSTEMTIME.
        ''' </summary>
        Public wDate As Short = 0
        Public wTime As Short = 0
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MY_MAX_PATH + 1)> _
        Public szFileName As String = Nothing
        ''' <summary>
        ''' Occupies three characters between szFileName and szAttribute, so the later fields sit at
        ''' the offsets the DLL writes to.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=3)> _
        Public dummy1 As String = Nothing
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=8)> _
        Public szAttribute As String = Nothing
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=8)> _
        Public szMode As String = Nothing
    End Class

    ''' <summary>
    ''' Receives the output of DosDateTimeToFileTime. It is a class, so the In/Out ByVal argument
    ''' goes by pointer and the written values come back.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Class FILETIME
        Public dwLowDateTime As Integer = 0
        Public dwHighDateTime As Integer = 0
    End Class

    ''' <summary>
    ''' Eight 16-bit fields in the order FileTimeToSystemTime writes them; ConvDateTime leaves its
    ''' result in the shared st instance.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Class SYSTEMTIME
        Public wYear As Short = 0
        Public wMonth As Short = 0
        Public wDayOfWeek As Short = 0
        Public wDay As Short = 0
        Public wHour As Short = 0
        Public wMinute As Short = 0
        Public wSecond As Short = 0
        Public wMilliseconds As Short = 0
    End Class

#End Region

#Region "Delegates"

    ''' <summary>
    ''' Signatures for the DLL exports that Load binds. Strings go out as ANSI pointers, and the
    ''' IntPtr this returns is the handle that the find and close calls take.
    ''' </summary>
    Private Delegate Function SevenZipOpenArchive(ByVal hwnd As IntPtr, <[In](), MarshalAs(UnmanagedType.LPStr)> ByVal szFileName As String, ByVal dwMode As Integer) As IntPtr
    Private Delegate Function SevenZipCloseArchive(ByVal harc As IntPtr) As Integer
    Private Delegate Function SevenZipFindFirst(ByVal harc As IntPtr, <[In](), MarshalAs(UnmanagedType.LPStr)> ByVal szWildName As String, <[In](), Out()> ByVal lpSubInfo As INDIVIDUALINFO) As Integer
    Private Delegate Function SevenZipFindNext(ByVal harc As IntPtr, <[In](), Out()> ByVal lpSubInfo As INDIVIDUALINFO) As Integer
    ''' <summary>
    ''' True while the DLL is already processing; both _Main routines check it right after Load and
    ''' give up in that case.
    ''' </summary>
    Public Delegate Function SevenZipGetRunning() As Boolean
    ''' <summary>
    ''' The DLL writes its text output into szOutput, and dwSize tells it that buffer's capacity.
    ''' The Integer result is 0 on success; any other value is looked up in nvc7zipEr as decimal
    ''' text.
    ''' </summary>
    Private Delegate Function SevenZipCommand(ByVal hwnd As IntPtr, <[In](), MarshalAs(UnmanagedType.LPStr)> ByVal szCmdLine As String, <[In](), Out(), MarshalAs(UnmanagedType.LPStr)> ByVal szOutput As System.Text.StringBuilder, ByVal dwSize As Integer) As Integer

#End Region
#Region "Native Functions"

    ''' <summary>
    ''' Returns zero when the DLL cannot be loaded, and Load treats that as its only failure.
    ''' </summary>
    <DllImport("Kernel32.dll", EntryPoint:="LoadLibrary", CharSet:=CharSet.Ansi)> _
    Private Shared Function LoadLibrary( _
        ByVal lpDllName As String) _
    As IntPtr
    End Function


    <DllImport("Kernel32.dll", EntryPoint:="FreeLibrary", CharSet:=CharSet.Auto)> _
    Private Shared Function FreeLibrary( _
        ByVal hModule As IntPtr) _
    As Integer
    End Function

    ''' <summary>
    ''' Export names go out as ANSI; a missing export yields zero, and Load then skips that
    ''' delegate.
    ''' </summary>
    <DllImport("Kernel32.dll", EntryPoint:="GetProcAddress", CharSet:=CharSet.Ansi)> _
    Private Shared Function GetProcAddress( _
        ByVal hModule As IntPtr, _
        ByVal lpProcName As String) _
    As IntPtr
    End Function

    ''' <summary>
    ''' Unpacks a DOS date and time into the FILETIME instance passed In/Out, and ConvDateTime then
    ''' reads that same instance.
    ''' </summary>
    <DllImport("Kernel32.dll", EntryPoint:="DosDateTimeToFileTime", CharSet:=CharSet.Ansi)> _
    Private Shared Function DosDateTimeToFileTime( _
        ByVal wFatDate As Short, _
        ByVal wFatTime As Short, _
        <[In](), Out()> ByVal lpFileTime As FILETIME) _
    As Boolean
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="FileTimeToSystemTime", CharSet:=CharSet.Ansi)> _
    Private Shared Function FileTimeToSystemTime( _
        <[In](), Out()> ByVal lpFileTime As FILETIME, _
        <[In](), Out()> ByVal lpSystemTime As SYSTEMTIME) _
    As Boolean
    End Function

    ''' <summary>
    ''' ANSI variant of the network connection call. VBByRefStr passes each String by reference in
    ''' the classic VB string form.
    ''' </summary>
    Private Declare Function WNetAddConnection Lib "mpr.dll" Alias "WNetAddConnectionA" ( _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpRemoteName As String, _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpPassword As String, _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpLocalName As String) As Integer

    ''' <summary>
    ''' Used only by fWNetCon, and only when it is asked to cancel after a successful connection.
    ''' </summary>
    Private Declare Function WNetCancelConnection Lib "mpr.dll" Alias "WNetCancelConnectionA" ( _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpName As String, _
        Optional ByVal fForce As Boolean = False) As Boolean

#End Region
#Region "Member Variables"
    ''' <summary>
    ''' Sets the length of the szFileName buffer in INDIVIDUALINFO.
    ''' </summary>
    Private Const MY_MAX_PATH As Integer = 512
    ''' <summary>
    ''' Module handle shared by every operation: Load sets it, Dispose releases it, and ConvDateTime
    ''' checks it before calling the kernel date functions.
    ''' </summary>
    Private Shared hModule As IntPtr
    ''' <summary>
    ''' Each delegate stays Nothing until Load finds the matching export, and keeps its earlier
    ''' binding if a later Load does not find it.
    ''' </summary>
    Private Shared OpenArchive As SevenZipOpenArchive
    Private Shared CloseArchive As SevenZipCloseArchive
    Private Shared FindFirst As SevenZipFindFirst
    Private Shared FindNext As SevenZipFindNext
    Private Shared GetRunning As SevenZipGetRunning
    Private Shared DoSevenZip As SevenZipCommand
#End Region
#End Region
    ''' <summary>
    ''' Shared scratch values for ConvDateTime; each call overwrites both.
    ''' </summary>
    Private Shared ft As FILETIME = New FILETIME
    Private Shared st As SYSTEMTIME = New SYSTEMTIME
    ''' <summary>
    ''' Prepares one operation: refills both error tables, loads 7-zip32.dll and binds each of the
    ''' six exports to its delegate. It returns False only when the DLL itself cannot be loaded.
    ''' Both _Main routines call it once per operation and pair it with Dispose, so the delegates
    ''' are meant to be used only between those two calls.
    ''' </summary>
    Private Shared Function Load() As Boolean

        Dim FarProcAddress As IntPtr
        ' Each table is cleared before refilling. Otherwise NameValueCollection.Add would append a
        ' second value under every key, and Item would then return both joined by a comma.
        sbSetnvc7zipEr()
        sbSetnvcWNetConEr()
        hModule = LoadLibrary("7-zip32.dll")
        If hModule = IntPtr.Zero Then
            Return False
        End If

        FarProcAddress = GetProcAddress(hModule, "SevenZipOpenArchive")
        If FarProcAddress <> IntPtr.Zero Then
            OpenArchive = DirectCast(Marshal.GetDelegateForFunctionPointer( _
                                            FarProcAddress, GetType(SevenZipOpenArchive)), _
                                            SevenZipOpenArchive)
        End If
        FarProcAddress = GetProcAddress(hModule, "SevenZipCloseArchive")
        If FarProcAddress <> IntPtr.Zero Then
            CloseArchive = DirectCast(Marshal.GetDelegateForFunctionPointer( _
                                            FarProcAddress, GetType(SevenZipCloseArchive)), _
                                            SevenZipCloseArchive)
        End If
        FarProcAddress = GetProcAddress(hModule, "SevenZipFindFirst")
        If FarProcAddress <> IntPtr.Zero Then
            FindFirst = DirectCast(Marshal.GetDelegateForFunctionPointer( _
                                            FarProcAddress, GetType(SevenZipFindFirst)), _
                                            SevenZipFindFirst)
        End If
        FarProcAddress = GetProcAddress(hModule, "SevenZipFindNext")
        If FarProcAddress <> IntPtr.Zero Then
            FindNext = DirectCast(Marshal.GetDelegateForFunctionPointer( _
                                            FarProcAddress, GetType(SevenZipFindNext)), _
                                            SevenZipFindNext)
        End If
        FarProcAddress = GetProcAddress(hModule, "SevenZipGetRunning")
        If FarProcAddress <> IntPtr.Zero Then
            GetRunning = DirectCast(Marshal.GetDelegateForFunctionPointer( _
                                            FarProcAddress, GetType(SevenZipGetRunning)), _
                                            SevenZipGetRunning)
        End If
        ' The command entry point is exported under the bare name SevenZip and bound to the
        ' SevenZipCommand delegate.
        FarProcAddress = GetProcAddress(hModule, "SevenZip")
        If FarProcAddress <> IntPtr.Zero Then
            DoSevenZip = DirectCast(Marshal.GetDelegateForFunctionPointer( _
                                            FarProcAddress, GetType(SevenZipCommand)), _
                                            SevenZipCommand)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Converts an entry's packed wDate and wTime first into ft and then into st, where callers
    ''' read the result. It does nothing when no module handle is held, and it ignores the Boolean
    ''' results of both kernel calls.
    ''' </summary>
    Private Shared Sub ConvDateTime(ByVal target As INDIVIDUALINFO)
        If hModule <> IntPtr.Zero Then
            DosDateTimeToFileTime(target.wDate, target.wTime, ft)
            FileTimeToSystemTime(ft, st)
        End If
    End Sub
    ''' <summary>
    ''' Releases the module that Load loaded. It runs on the busy path and at the end of both _Main
    ''' routines, and the bound delegates must not be invoked again until the next Load.
    ''' </summary>
    Private Shared Sub Dispose()
        If hModule <> IntPtr.Zero Then
            FreeLibrary(hModule)
        End If
    End Sub
    ''' <summary>
    ''' Keys are stored as decimal strings, because Add receives the Integer code converted to
    ''' String, so lookups must use ret.ToString. For example, code &amp;H800A is stored and found
    ''' under 32778. A code that is not in the table makes Item return Nothing.
    ''' </summary>
    Private Shared nvc7zipEr As System.Collections.Specialized.NameValueCollection = New System.Collections.Specialized.NameValueCollection   'エラーコード変換用コレクション
    Private Shared Sub sbSetnvc7zipEr()
        nvc7zipEr.Clear()
        ' Code 0 is the success result that both _Main routines test for.
        nvc7zipEr.Add(0, "正常終了。")
        nvc7zipEr.Add(&H8000, "ERROR_START")
        nvc7zipEr.Add(&H8005, "ERROR_DISK_SPACE")
        nvc7zipEr.Add(&H8006, "ファイルは読取専用です。")
        nvc7zipEr.Add(&H8007, "ERROR_USER_SKIP")
        nvc7zipEr.Add(&H8008, "ERROR_UNKNOWN_TYPE")
        nvc7zipEr.Add(&H8009, "7-ZIP32.DLL で扱えない格納モードで格納されています。")
        nvc7zipEr.Add(&H800A, "入力されたパスワードが間違っています。")
        nvc7zipEr.Add(&H800B, "格納ファイルが 7-ZIP32.DLL が対応していないバージョンの形式です。")
        nvc7zipEr.Add(&H800C, "格納ファイルのチェックサムが合っていません。")
        nvc7zipEr.Add(&H800D, "ファイルを開けませんでした。")
        nvc7zipEr.Add(&H800E, "ERROR_MORE_FRESH")
        nvc7zipEr.Add(&H800F, "ERROR_NOT_EXIST")
        nvc7zipEr.Add(&H8010, "ERROR_ALREADY_EXIST")
        nvc7zipEr.Add(&H8011, "ERROR_TOO_MANY_FILES")
        nvc7zipEr.Add(&H8012, "ERROR_MAKEDIRECTORY")
        nvc7zipEr.Add(&H8013, "書き込みエラーが生じました。")
        nvc7zipEr.Add(&H8014, "ERROR_HUFFMAN_CODE")
        nvc7zipEr.Add(&H8015, "ERROR_COMMENT_HEADER")
        nvc7zipEr.Add(&H8016, "ERROR_HEADER_CRC")
        nvc7zipEr.Add(&H8017, "ERROR_HEADER_BROKEN")
        nvc7zipEr.Add(&H8018, "ERROR_ARC_FILE_OPEN")
        nvc7zipEr.Add(&H8019, "指定したファイルは、アーカイブファイルではありません。")
        nvc7zipEr.Add(&H801A, "ERROR_CANNOT_READ")
        nvc7zipEr.Add(&H801B, "ERROR_FILE_STYLE")
        nvc7zipEr.Add(&H801C, "コマンド指定が間違っています。")
        nvc7zipEr.Add(&H801D, "ERROR_MORE_HEAP_MEMORY")
        nvc7zipEr.Add(&H801E, "グローバルメモリが不足しています。")
        nvc7zipEr.Add(&H801F, "既に 7-ZIP32.DLL が動作中です。")
        nvc7zipEr.Add(&H8020, "ユーザーによって処理が中断されました。")
        nvc7zipEr.Add(&H8021, "書庫とハンドルを関連付ける前にAPIが使用されました。")
        nvc7zipEr.Add(&H8022, "APIの呼出し順に誤りがあります。")
        nvc7zipEr.Add(&H8023, "ERROR_NOT_SUPPORT")
        nvc7zipEr.Add(&H8024, "ERROR_TIME_STAMP")
        nvc7zipEr.Add(&H8025, "ERROR_TMP_OPEN")
        nvc7zipEr.Add(&H8026, "ERROR_LONG_FILE_NAME")
        nvc7zipEr.Add(&H8027, "ERROR_ARC_READ_ONLY")
        nvc7zipEr.Add(&H8028, "ERROR_SAME_NAME_FILE")
        nvc7zipEr.Add(&H8029, "ERROR_NOT_FIND_ARC_FILE")
        nvc7zipEr.Add(&H802A, "ERROR_RESPONSE_READ")
        nvc7zipEr.Add(&H802B, "ERROR_NOT_FILENAME")
        nvc7zipEr.Add(&H802C, "ERROR_TMP_COPY")
        nvc7zipEr.Add(&H802D, "ERROR_EOF")
        nvc7zipEr.Add(&H802E, "ERROR_ADD_TO_LARC")
        nvc7zipEr.Add(&H802F, "ERROR_TMP_BACK_SPACE")
        nvc7zipEr.Add(&H8030, "ERROR_SHARING")
        nvc7zipEr.Add(&H8031, "ERROR_NOT_FIND_FILE")
        nvc7zipEr.Add(&H8032, "ERROR_LOG_FILE")
        nvc7zipEr.Add(&H8033, "ERROR_NO_DEVICE")
        nvc7zipEr.Add(&H8034, "ERROR_GET_ATTRIBUTES")
        nvc7zipEr.Add(&H8035, "ERROR_SET_ATTRIBUTES")
        nvc7zipEr.Add(&H8036, "ERROR_GET_INFORMATION")
        nvc7zipEr.Add(&H8037, "ERROR_GET_POINT")
        nvc7zipEr.Add(&H8038, "ERROR_SET_POINT")
        nvc7zipEr.Add(&H8039, "タイムスタンプの変換ができません。")
        nvc7zipEr.Add(&H803A, "ERROR_GET_TIME")
        nvc7zipEr.Add(&H803B, "ERROR_SET_TIME")
        nvc7zipEr.Add(&H803C, "ERROR_CLOSE_FILE")
        nvc7zipEr.Add(&H803D, "ERROR_HEAP_MEMORY")
        nvc7zipEr.Add(&H803E, "ERROR_HANDLE")
        nvc7zipEr.Add(&H803F, "ERROR_TIME_STAMP_RANGE")
        nvc7zipEr.Add(&H8040, "ERROR_MAKE_ARCHIVE")
        nvc7zipEr.Add(&H8041, "ERROR_NOT_CONFIRM_NAME")
        nvc7zipEr.Add(&H8042, "ERROR_UNEXPECTED_EOF")
        nvc7zipEr.Add(&H8043, "ERROR_INVALID_END_MARK")
        nvc7zipEr.Add(&H8044, "ERROR_INVOLVED_LZH")
        nvc7zipEr.Add(&H8045, "ERROR_NO_END_MARK")
        nvc7zipEr.Add(&H8046, "ERROR_HDR_INVALID_SIZE")
        nvc7zipEr.Add(&H8047, "ERROR_UNKNOWN_LEVEL")
        nvc7zipEr.Add(&H8048, "ERROR_BROKEN_DATA")
    End Sub
    ''' <summary>
    ''' Same scheme for the codes WNetAddConnection returns, keyed by decimal text such as 53 or
    ''' 1222; fWNetCon looks them up with CStr of the result.
    ''' </summary>
    Private Shared nvcWNetConEr As System.Collections.Specialized.NameValueCollection = New System.Collections.Specialized.NameValueCollection   'エラーコード変換用コレクション
    Private Shared Sub sbSetnvcWNetConEr()
        nvcWNetConEr.Clear()
        nvcWNetConEr.Add(0, "正常終了。")
        nvcWNetConEr.Add(5, "アクセスが拒否されました。")
        nvcWNetConEr.Add(53, "ネットワーク パスが見つかりません。")
        nvcWNetConEr.Add(67, "ネットワーク名が見つかりません。")
        nvcWNetConEr.Add(85, "指定したデバイスは既に接続されています。")
        nvcWNetConEr.Add(86, "指定したパスワードが無効です。")
        nvcWNetConEr.Add(1203, "UNCパスが使えないため操作を実行できません。")
        nvcWNetConEr.Add(1222, "ネットワークが存在しないか、または起動されていません。")
    End Sub

    ''' <summary>
    ''' Connects to a network resource and returns the raw result, 0 on success, and passes its
    ''' table text back through strErr. When isCancel is True and a local name was given, a
    ''' successful connection is cancelled again at once. The callers in this file pass an empty
    ''' local name and False, so their connections stay open.
    ''' </summary>
    Private Shared Function fWNetCon(ByVal lpRemoteName As String, _
                              ByVal lpPassword As String, _
                              ByVal lpLocalName As String, _
                              ByRef strErr As String, _
                              Optional ByVal isCancel As Boolean = False) As Integer
        'UNCを使えるようにする
        fWNetCon = WNetAddConnection(lpRemoteName, lpPassword, lpLocalName)

        ' A code outside the table leaves strErr as Nothing, which the callers' string
        ' concatenation treats as empty.
        strErr = nvcWNetConEr.Item(CStr(fWNetCon))

        If fWNetCon = 0 And lpLocalName <> String.Empty And isCancel = True Then
            WNetCancelConnection(lpLocalName, False)   'UNC 切断
        End If

    End Function


    ''' <summary>
    ''' Extracts zipFile into toDir and shows message boxes on failure; an empty strPWD means no
    ''' password switch.
    ''' </summary>
    Public Overloads Shared Function deCompress7Z(ByVal hwnd As IntPtr, _
                                                ByVal zipFile As String, _
                                                ByVal toDir As String, _
                                                ByVal strPWD As String) As Boolean
        deCompress7Z = deCompress7Z_Main(hwnd, zipFile, toDir, strPWD, False, Nothing)
    End Function
    ''' <summary>
    ''' With NoMsg True, failures stay silent and the extract command gains the quiet switches.
    ''' </summary>
    Public Overloads Shared Function deCompress7Z(ByVal hwnd As IntPtr, _
                                                ByVal zipFile As String, _
                                                ByVal toDir As String, _
                                                ByVal strPWD As String, _
                                                ByVal NoMsg As Boolean) As Boolean
        deCompress7Z = deCompress7Z_Main(hwnd, zipFile, toDir, strPWD, NoMsg, Nothing)
    End Function
    ''' <summary>
    ''' Also hands back the archive's entry names through sArcFileName, which is replaced by a new
    ''' array.
    ''' </summary>
    Public Overloads Shared Function deCompress7Z(ByVal hwnd As IntPtr, _
                                                ByVal zipFile As String, _
                                                ByVal toDir As String, _
                                                ByVal strPWD As String, _
                                                ByVal NoMsg As Boolean, _
                                                ByRef sArcFileName As String()) As Boolean
        deCompress7Z = deCompress7Z_Main(hwnd, zipFile, toDir, strPWD, NoMsg, sArcFileName)
    End Function

    ''' <summary>
    ''' Overload without a window handle; Nothing converts to IntPtr.Zero for OpenArchive.
    ''' </summary>
    Public Overloads Shared Function deCompress7Z(ByVal zipFile As String, _
                                        ByVal toDir As String, _
                                        ByVal strPWD As String) As Boolean
        deCompress7Z = deCompress7Z_Main(Nothing, zipFile, toDir, strPWD, False, Nothing)
    End Function


    ''' <summary>
    ''' Returns True only when the extract command returns 0. Every earlier failure returns False
    ''' after an optional message box, and a command error leaves the default False. The archive is
    ''' opened once just to list its entries and closed again, and the extraction then runs as a
    ''' separate command string.
    ''' </summary>
    Private Shared Function deCompress7Z_Main(ByVal hwnd As IntPtr, _
                           ByVal zipFile As String, _
                           ByVal toDir As String, _
                           ByVal strPWD As String, _
                           ByVal NoMsg As Boolean, _
                           ByRef sArcFileName As String()) As Boolean

        Dim handle As IntPtr
        Dim i As Integer
        Dim ret As Integer

        Dim strErr As String = String.Empty
        Dim strMsg As String = String.Empty


        ' i starts at MB_OK, so the existence check below still runs for a local path; a failed
        ' UNC connection has already returned by then.
        i = MB_OK
        ' A VB string literal has no escapes, so "\\" is two backslashes and any path containing
        ' them is treated as UNC. For \\server\share\a.zip, the connection goes to \\server\share
        ' with no password.
        If zipFile.IndexOf("\\") >= 0 Then  'UNCの場合
            i = fWNetCon(IO.Path.GetDirectoryName(zipFile), "", "", strErr, False)
            If i <> 0 Then
                strMsg = "解凍対象ファイル(UNC 認証)が確認できませんでした...　　" + vbCrLf + strErr + vbCrLf + zipFile
                If Not NoMsg Then
                    i = MsgBox(strMsg, vbExclamation, "エラー")
                End If
                Return False
            End If
        End If
        '解凍対象ファイルの存在チェック
        If Not (IO.File.Exists(zipFile)) Then
            ' i is still MB_OK on both paths that reach this check, so a missing file always
            ' returns False here.
            If i = MB_OK Then
                strMsg = "解凍対象ファイルが見つかりませんでした。" + vbCrLf + zipFile + vbCrLf + "deCompress7Z"
                If Not NoMsg Then
                    i = MsgBox(strMsg, vbExclamation, "エラー")
                End If
                Return False
            End If
        End If

        ' load the dll
        If Load() = False Then
            strMsg = "7-zip32.dllをロードできません...　　"
            If Not NoMsg Then
                i = MsgBox(strMsg, vbExclamation, "エラー")
            End If
            Return False
        End If
        Dim target As INDIVIDUALINFO = New INDIVIDUALINFO

        ' Checked only after Load has bound the delegate; a busy DLL has its module released again
        ' before returning.
        If GetRunning.Invoke = True Then
            ' is something lke a "7-zip32.dll is already in use...

            strMsg = "7-zip32.dll が使用中です...　　"
            If Not NoMsg Then
                i = MsgBox(strMsg, vbExclamation, "エラー")
            End If
            Dispose()
            Return False
        End If
        ' Mode 0 opens the archive for listing. The returned handle serves the find calls and is
        ' closed before extraction.
        handle = OpenArchive.Invoke(hwnd, zipFile, 0)

        ' The wildcard "*" selects every entry, and a result of 0 means target now holds the first
        ' one. The same target object is refilled by each FindNext.
        ret = FindFirst.Invoke(handle, "*", target)
        Console.Write(target.szFileName)

        ' ReDim discards whatever array the caller passed, and element 0 is taken from target
        ' whatever FindFirst returned. Overloads that pass Nothing never see this list.
        ReDim sArcFileName(0)
        sArcFileName(0) = target.szFileName

        If ret = 0 Then

            Do While True

                ' Each further entry grows the array by one with ReDim Preserve, so after three
                ' entries UBound is 2. Any non-zero result ends the loop.
                ret = FindNext.Invoke(handle, target)
                If ret = 0 Then
                    ReDim Preserve sArcFileName(UBound(sArcFileName) + 1)
                    sArcFileName(UBound(sArcFileName)) = target.szFileName
                Else
                    Exit Do
                End If
            Loop
        End If

        ' The listing handle is closed before the command runs, and ret is reused for the
        ' command's result.
        ret = CloseArchive.Invoke(handle)
        ' A capacity of 500 is what the DLL is told it may fill with output text.
        Dim sLogData As New System.Text.StringBuilder(500)
        Dim s引数 As String
        ' Example: zipFile C:\a.zip, toDir C:\out and strPWD pw give ` x  -y -p"pw" "C:\a.zip"
        ' -o"C:\out"`. Comparing with Nothing also treats an empty string as no password. The
        ' password goes in quoted, so it may hold spaces but not double quotes. -y answers
        ' every prompt with yes, so existing files are overwritten.
        If Not NoMsg Then
            s引数 = " x  -y " &
                        CStr(IIf(strPWD = Nothing, "", "-p""" & strPWD & """ ")) & """" &
                        zipFile & """" & " -o" & """" & toDir & """"
        Else
            ' The quiet form is the same command with -hide and -bd added, tying the DLL's own
            ' display to the flag that suppresses message boxes.
            s引数 = " x  -hide -bd -y " + CStr(IIf(strPWD = Nothing, "", "-p""" & strPWD & """ ")) & """" +
            zipFile & """" + " -o" + """" + toDir + """"
        End If


        ' Runs the command with no window handle and passes sLogData.Capacity as the output size.
        ret = DoSevenZip.Invoke(Nothing, s引数, sLogData, sLogData.Capacity)
        If ret = 0 Then
            deCompress7Z_Main = True
        Else
            ' The message shows the decimal code, its table text, and the full argument string,
            ' password switch included.
            strMsg = "7-zip32.dll でエラーがありました...　　" + vbCrLf +
                    ret.ToString + vbCrLf + nvc7zipEr.Item(ret.ToString) + vbCrLf + vbCrLf +
                    s引数 + vbCrLf + "zip7.DoSevenZip"
            If Not NoMsg Then
                i = MsgBox(strMsg, vbExclamation, "エラー")
            End If
        End If
        ' The result code and the DLL's output text go to the console on both success and failure.
        Console.WriteLine(ret.ToString)
        Console.WriteLine(sLogData.ToString)

        ' The module is released whether or not the command succeeded.
        Dispose()
    End Function

    ''' <summary>
    ''' Compression presets for Compress7Z. The members take the default values 通常=0, 無圧縮=1, 高速7z=2
    ''' and 高圧縮率7z=3, and Compress7Z_Main turns each one into command switches.
    ''' </summary>
    Public Enum SevinZipType
        通常
        無圧縮
        高速7z
        高圧縮率7z
    End Enum

    ''' <summary>
    ''' Defaults both NoMsg and ArcHide to True and uses 通常. Unlike the deCompress7Z overloads
    ''' without NoMsg, this one therefore shows no message boxes.
    ''' </summary>
    Public Overloads Shared Function Compress7Z(ByVal hwnd As IntPtr, _
                                            ByVal zipFile As String, _
                                            ByVal srcPath As String, _
                                            ByVal FolderUNCPW As String, _
                                            ByVal zipPWD As String _
                                            ) As Boolean
        Compress7Z = Compress7Z_Main(hwnd, zipFile, srcPath, FolderUNCPW, zipPWD, True, True, SevinZipType.通常)
    End Function


    ''' <summary>
    ''' Takes NoMsg from the caller while keeping ArcHide True and the 通常 preset.
    ''' </summary>
    Public Overloads Shared Function Compress7Z(ByVal hwnd As IntPtr, _
                                            ByVal zipFile As String, _
                                            ByVal srcPath As String, _
                                            ByVal FolderUNCPW As String, _
                                            ByVal zipPWD As String, _
                                            ByVal NoMsg As Boolean _
                                            ) As Boolean
        Compress7Z = Compress7Z_Main(hwnd, zipFile, srcPath, FolderUNCPW, zipPWD, NoMsg, True, SevinZipType.通常)
    End Function
    ''' <summary>
    ''' Takes ArcHide from the caller; when it is False, the command omits -hide.
    ''' </summary>
    Public Overloads Shared Function Compress7Z(ByVal hwnd As IntPtr, _
                                            ByVal zipFile As String, _
                                            ByVal srcPath As String, _
                                            ByVal FolderUNCPW As String, _
                                            ByVal zipPWD As String, _
                                            ByVal NoMsg As Boolean, _
                                            ByVal ArcHide As Boolean _
                                            ) As Boolean
        Compress7Z = Compress7Z_Main(hwnd, zipFile, srcPath, FolderUNCPW, zipPWD, NoMsg, ArcHide, SevinZipType.通常)
    End Function
    Public Overloads Shared Function Compress7Z(ByVal hwnd As IntPtr, _
                                            ByVal zipFile As String, _
                                            ByVal srcPath As String, _
                                            ByVal FolderUNCPW As String, _
                                            ByVal zipPWD As String, _
                                            ByVal NoMsg As Boolean, _
                                            ByVal ArcHide As Boolean, _
                                            ByVal SevinZipType As SevinZipType _
                                            ) As Boolean
        Compress7Z = Compress7Z_Main(hwnd, zipFile, srcPath, FolderUNCPW, zipPWD, NoMsg, ArcHide, SevinZipType)
    End Function

    ''' <summary>
    ''' Overload without a window handle; Nothing converts to IntPtr.Zero.
    ''' </summary>
    Public Overloads Shared Function Compress7Z(ByVal zipFile As String, _
                                            ByVal srcPath As String, _
                                            ByVal FolderUNCPW As String, _
                                            ByVal zipPWD As String, _
                                            ByVal NoMsg As Boolean, _
                                            ByVal ArcHide As Boolean, _
                                            ByVal SevinZipType As SevinZipType _
                                            ) As Boolean
        Compress7Z = Compress7Z_Main(Nothing, zipFile, srcPath, FolderUNCPW, zipPWD, NoMsg, ArcHide, SevinZipType)
    End Function

    ''' <summary>
    ''' Builds an add command that archives srcPath into zipFile and runs it, returning True only
    ''' when the command returns 0. FolderUNCPW is used only as the password for the UNC connection,
    ''' and zipPWD only as the archive password.
    ''' </summary>
    Private Overloads Shared Function Compress7Z_Main(ByVal hwnd As IntPtr, _
                                                      ByVal zipFile As String, _
                                                      ByVal srcPath As String, _
                                                      ByVal FolderUNCPW As String, _
                                                      ByVal zipPWD As String, _
                                                      ByVal NoMsg As Boolean, _
                                                     ByVal ArcHide As Boolean, _
                                                     ByVal SevinZipType As SevinZipType
                                                      ) As Boolean

        Dim i As Integer
        Dim strErr As String = String.Empty
        Dim strMsg As String = ""


        ' Connects to the directory of srcPath, so \\server\share\data connects to \\server\share.
        ' The share password is passed only when FolderUNCPW is not empty.
        If srcPath.IndexOf("\\") >= 0 Then  'UNCの場合

            If FolderUNCPW = String.Empty Then
                i = fWNetCon(IO.Path.GetDirectoryName(srcPath), "", "", strErr, False)

            Else
                i = fWNetCon(IO.Path.GetDirectoryName(srcPath), FolderUNCPW, "", strErr, False)

            End If
            If i <> 0 Then
                strMsg = "圧縮対象ファイル(UNC 認証)が確認できませんでした...　　" + vbCrLf + strErr + vbCrLf + srcPath + vbCrLf + FolderUNCPW
                If Not NoMsg Then
                    i = MsgBox(strMsg, vbExclamation, "エラー " + My.Application.Info.AssemblyName)
                End If
                Return False
            End If

        End If

        ' load the dll
        If Load() = False Then

            strMsg = "7-zip32.dll をロードできません...　　"
            If Not NoMsg Then
                i = MsgBox(strMsg, vbExclamation, "エラー " + My.Application.Info.AssemblyName)
            End If
            Return False

        End If

        If GetRunning.Invoke = True Then
            ' is something lke a "7-zip32.dll is already in use...

            strMsg = "7-zip32.dll が使用中です...　　"
            If Not NoMsg Then
                i = MsgBox(strMsg, vbExclamation, "エラー " + My.Application.Info.AssemblyName)
            End If
            Dispose()
            Return False
        End If

        '圧縮実行
        Dim pwd1 As String = " "
        ' Without a password pwd1 stays a single space; with zipPWD pw it becomes  -p"pw" , with a
        ' space on each side.
        If Not (zipPWD = "") Then
            pwd1 = " -p""" + zipPWD + """ "
        End If

        ' The trailing space separates the quoted archive name from the password switch or the
        ' source path that follows.
        Dim s7zipFile As String = """" + zipFile + """ "
        Dim s圧縮対象ファイル As String = """" + srcPath + """"
        Dim s引数 As String = "a "

        ' The -hide switch depends on ArcHide alone, independently of NoMsg.
        If ArcHide = True Then
            s引数 &= " -hide "
        End If
        ' Example: zipFile C:\a.zip, srcPath C:\src, zipPWD pw, ArcHide True and 通常 give a  -hide
        ' -tzip -ssw -mx1 -mmt=on "C:\a.zip"  -p"pw" "C:\src". Every branch appends the archive
        ' name, password switch and source path in that order.
        Select Case SevinZipType
            ' 7z archive at level 7 with four threads and an LZMA2 method string.
            Case SevinZipType.高圧縮率7z  '(2)LZMA法による高圧縮率、遅い 7-ZIP圧縮率描大
                s引数 &= " -t7z -ssw -mx7 -mmt=4 -m0=LZMA2:d=23:a=1 " & s7zipFile & pwd1 & s圧縮対象ファイル

            ' 7z archive at level 1 with multithreading on and an LZMA method string.
            Case SevinZipType.高速7z '(1)-- LZMA法による高速圧縮 　7-ZIP圧縮率描大
                s引数 &= " -t7z -ssw -mx1 -mmt=on -m0=LZMA:a=0:mf=hc4 " & s7zipFile & pwd1 & s圧縮対象ファイル

            ' Zip archive at level 0, without -ssw or a thread switch.
            Case SevinZipType.無圧縮
                s引数 &= " -tzip -mx0 " & s7zipFile & pwd1 & s圧縮対象ファイル

            ' 通常 and any value not listed above produce a zip archive at level 1 with
            ' multithreading on.
            Case Else
                s引数 &= " -tzip -ssw -mx1 -mmt=on " & s7zipFile & pwd1 & s圧縮対象ファイル

        End Select

        Dim sLogData As New System.Text.StringBuilder(500)
        ' i is reused for the command result, so the UNC result is no longer available after this.
        i = DoSevenZip.Invoke(Nothing, s引数, sLogData, sLogData.Capacity)

        If i = 0 Then
            Compress7Z_Main = True
        Else

            ' Same message layout as the extract path, listing the decimal code, the table text
            ' and the full argument string.
            strMsg = "7-zip32.dll でエラーがありました...　　" + vbCrLf +
                    i.ToString + vbCrLf + nvc7zipEr.Item(i.ToString) + vbCrLf + vbCrLf +
                    s引数 + vbCrLf + "zip7.DoSevenZip"
            If Not NoMsg Then
                i = MsgBox(strMsg, vbExclamation, "エラー " + My.Application.Info.AssemblyName)
            End If

        End If


        ' The module is released after the command whatever its result; the UNC connection stays
        ' open.
        Dispose()

    End Function

    ''' <summary>
    ''' Zero; deCompress7Z_Main uses it as the starting value of i and treats it as the no-error
    ''' state.
    ''' </summary>
    Private Const MB_OK As Integer = 0

End Class
