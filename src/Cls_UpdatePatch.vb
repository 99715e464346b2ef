Imports System.IO.File
Imports System.IO

Public Class Cls_UpdatePatch

    '定数定義
    Private ReadOnly cnORCA_PUSHER_SUPPORT_DOWNLOADS_FOLDER_URL As String = System.Configuration.ConfigurationManager.AppSettings("OrcaPusherSupportDownloadsFolderUrl")   'ダウンロードフォルダのURL(App.config)
    ''' <summary>
    ''' The same name is used for the remote file under the download URL and for the local copy
    ''' under renveLinAppPath.
    ''' </summary>
    Private Const cnORCA_PUSHER_UPDATE_PATCH_INF_TXT_FILE_NAME As String = "ahorcapsuheruppatch.txt"                    '更新用パッチ定義ファイル名(txt)
    ''' <summary>
    ''' Like the text file, the zip has one name both locally and remotely, and the old local copy
    ''' is deleted before each download.
    ''' </summary>
    Private Const cnORCA_PUSHER_UPDATE_PATCH_ZIP_FILE_NAME As String = "ahorcapsuheruppatch.zip"                        '更新用パッチファイル圧縮ファイル(zip)
    ''' <summary>
    ''' Expected directly under renveLinAppPath, not inside the PatchArchives extraction folder.
    ''' UpdateStart_NewPatch stops with a message if it is absent.
    ''' </summary>
    Private Const cnORCA_PUSHER_PATCH_UPDATE_EXE As String = "RenveLinPatchUpdate.exe"                            'パッチ適用実行ファイル(exe)

    ''' <summary>
    ''' Set by OpenFile_TextFile on a read exception and shown by Check_NewUpdatePatch. Nothing in
    ''' this class clears it between calls.
    ''' </summary>
    Private strOnErrMsgText As String = ""

    ''' <summary>
    ''' Raw lines of the patch definition file, resized to 100 slots by each OpenFile_TextFile call.
    ''' </summary>
    Private rstrImpFileRowData() As String
    ''' <summary>
    ''' Column values of the row last split by Get_FileRowData, resized to 1000 slots and emptied
    ''' before each split.
    ''' </summary>
    Private rstrFileColValue() As String

    ''' <summary>
    ''' Both are filled by ReadFile_PatchTxt from the last data row of the definition file. The
    ''' properties expose them and allow overwriting.
    ''' </summary>
    Private updpPatchUpDateTime As String = ""
    Private updpPatchVerNo As String = ""

    Private clsFuncChar As New Cls_FuncChar

    Public Property pmPatchVerNo As String
        Get
            Return (updpPatchVerNo)
        End Get
        Set(value As String)
            updpPatchVerNo = value
        End Set
    End Property

    Public Property pmPatchUpDateTime As String
        Get
            Return (updpPatchUpDateTime)
        End Get
        Set(value As String)
            updpPatchUpDateTime = value
        End Set
    End Property

    '【機能】     新規パッチが存在するかを確認する関数
    '【引数】     (void)
    '【戻り値】   Boolean   : True = 成功(OrcaPusherのアップデートが開始されます)  False = エラーまたはパッチが存在しない
    Public Function Check_NewUpdatePatch() As Boolean

        'パッチ定義ファイルからファイルの内容を取得する
        Dim bolRet As Boolean = False

        Dim strDownLoadTextFilePath As String = ""
        Dim strFuncMsg As String = ""
        Dim strCheckOrcaVerNo As String = ""

        Dim strValidOrcaVerNo As String = ""

        On Error GoTo ErrorHandler


        ' Steps run in order: download the definition file next to the application, parse it into
        ' updpPatchVerNo and updpPatchUpDateTime, then compare versions. Each failure shows a
        ' message and returns False. A patch that is not newer returns False silently. True only
        ' reports that a newer patch exists; the update itself starts in UpdateStart_NewPatch.
        strDownLoadTextFilePath = renveLinAppPath & cnORCA_PUSHER_UPDATE_PATCH_INF_TXT_FILE_NAME    '更新用パッチ定義ファイル名(txt)
        '更新用パッチ定義ファイル
        If (Download_PacthTxtFile(strDownLoadTextFilePath) = False) Then
            Return (False)
        End If

        If (ReadFile_PatchTxt(strDownLoadTextFilePath) = False) Then
            ' OpenFile_TextFile sets strOnErrMsgText only on a read exception. An empty file
            ' returns False without setting it, so the fallback text is shown.
            strFuncMsg = strOnErrMsgText
            If (strOnErrMsgText = "") Then
                strFuncMsg = "パッチ定義ファイルの読み込みに失敗しました"
            End If
            MsgBox(strFuncMsg, vbOKOnly + vbExclamation, "エラーメッセージ")
            Return (False)
        End If

        'txtのデータ
        'バージョン,アップデート日時
        'バージョン番号=1.00.01形式でないとエラー
        If (updpPatchVerNo = "") Then
            MsgBox("バージョン番号の取得に失敗しました", vbOKOnly + vbExclamation, "エラーメッセージ")
            Return (False)
        End If

        '“.”を取り除き数値と数値を比較する
        With clsFuncChar
            ' Dots are removed and the digits are compared as whole numbers. For example,
            ' "1.00.02" becomes 10002 and beats "1.00.01" as 10001. A non-numeric result makes
            ' CLng raise, which goes to ErrorHandler and returns False.
            strCheckOrcaVerNo = .Change_CharToChar(updpPatchVerNo, ".", "")
            strValidOrcaVerNo = .Change_CharToChar(cnORCA_PUSHER_SYSTEM_VER_NO, ".", "")
        End With
        If (CLng(strCheckOrcaVerNo) > CLng(strValidOrcaVerNo)) Then
            '更新パッチ許可有効ORCAバージョンより大きければ
            bolRet = True
        End If

        Return (bolRet)

ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "Check_NewUpdatePatch")
        Return (False)

    End Function

    '【機能】     パッチ定義用のテキストファイルを特定のURLからダウンロードし、取得する関数
    '【引数】     (Input) strDownloadFile       : 保存するパス
    '【戻り値】   Boolean   : True = 成功    False = エラーまたは新規パッチファイルが存在しない
    Private Function Download_PacthTxtFile(ByVal strDownloadFile As String) As Boolean

        Dim strDownLoadUrl As String = ""

        On Error GoTo ErrorHandler
        strDownLoadUrl = cnORCA_PUSHER_SUPPORT_DOWNLOADS_FOLDER_URL & cnORCA_PUSHER_UPDATE_PATCH_INF_TXT_FILE_NAME

        ' The old copy is removed first so that the existence check after the download proves this
        ' download produced the file.
        If (UCase$(Dir(strDownloadFile)) <> "") Then
            My.Computer.FileSystem.DeleteFile(strDownloadFile)
        End If

        'ダウンロード前に通信暗号を設定しないとダウンロードに失敗するため(.Net? のデフォルトの暗号方式を上書き)
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        ' Arguments: no user name or password, progress UI shown, a 10000 ms timeout, overwrite
        ' allowed, and a user cancel does nothing instead of throwing. Network errors throw and go
        ' to ErrorHandler.
        My.Computer.Network.DownloadFile(strDownLoadUrl, strDownloadFile, "", "", True, 10000, True, FileIO.UICancelOption.DoNothing)

        If (UCase$(Dir(strDownloadFile)) = "") Then
            '“パッチ定義ファイルダウンロードに失敗しました”
            MsgBox("更新パッチ定義ファイルのダウンロードに失敗しました", vbOKOnly + vbExclamation, "エラーメッセージ")
            Return (False)
        End If


        Return (True)

ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "Download_PacthTxtFile")
        Return (False)

    End Function

    '配列の内容を初期化する
    Private Sub Clear_FileColValue()

        Dim i As Integer = 0


        On Error GoTo ErrorHandler


        ' ReDim without Preserve discards the previous row's values. Upper bound 999 gives 1000
        ' slots, and they are filled with empty strings so unused columns read as "" rather than
        ' Nothing.
        ReDim rstrFileColValue(999)

        For i = 0 To 999
            rstrFileColValue(i) = ""
        Next

        Exit Sub

ErrorHandler:
        Exit Sub

    End Sub

    '１コード分のデータを返却します
    Private Function Get_FileRowData(ByVal strRow As String) As Integer

        ' Splits the row on every comma, then strips all double quotes and outer spaces from each
        ' piece; quotes do not protect commas. Example: 1.00.02, "abc" gives column 0 "1.00.02"
        ' and column 1 "abc", and the function returns 2.
        Dim intKC As Integer = 0
        Dim intColNow As Integer = 0
        Dim intHp As Integer = 0
        Dim intWp As Integer = 0
        Dim strWord As String = ""
        Dim intIsContainsDoubleQuotation As Integer
        Dim bolIsContainsDoubleQuotationLoopBreak As Boolean = False


        On Error GoTo ErrorHandler


        Call Clear_FileColValue()    '配列の初期化

        ' InStr and Mid are 1-based, so scanning starts at character 1.
        intColNow = 1

        ' Each pass takes the text up to the next comma. The piece after the last comma ends the
        ' loop, and at most 201 passes run.
        For intKC = 0 To 200
            intHp = InStr(intColNow, strRow, ",")
            If (intHp > 0) Then
                strWord = Mid(strRow, intColNow, intHp - intColNow)

                bolIsContainsDoubleQuotationLoopBreak = False
                ' Repeats until no quote remains, so every quote is removed whether
                ' Change_CharToChar replaces one occurrence or all of them.
                Do While (bolIsContainsDoubleQuotationLoopBreak = False)
                    'ダブルコーテーション文字有無を検索
                    intIsContainsDoubleQuotation = InStr(1, strWord, ControlChars.Quote, CompareMethod.Text)

                    If (intIsContainsDoubleQuotation > 0) Then
                        strWord = clsFuncChar.Change_CharToChar(strWord, ControlChars.Quote, "")
                    Else
                        bolIsContainsDoubleQuotationLoopBreak = True
                    End If
                Loop

                rstrFileColValue(intKC) = RTrim(LTrim(strWord))
                intColNow = intHp + 1
            Else
                ' Length of the text after the last comma. A trailing comma or an empty row gives
                ' 0, which is stored as an empty last column; for example, "a," yields "a" and "".
                intWp = Len(strRow) - intColNow + 1

                If (intWp < 1) Then
                    rstrFileColValue(intKC) = ""
                    Exit For
                End If

                strWord = Mid(strRow, intColNow, intWp)

                'ダブルコーテーション文字有無を検索
                intIsContainsDoubleQuotation = InStr(1, strWord, ControlChars.Quote, CompareMethod.Text)
                If (intIsContainsDoubleQuotation > 0) Then
                    strWord = clsFuncChar.Change_CharToChar(strWord, ControlChars.Quote, "")
                End If


                rstrFileColValue(intKC) = RTrim(LTrim(strWord)) 'カラムの値を格納する
                Exit For
            End If
        Next

        ' intKC is the index of the last column filled, so the count is one more. Normal paths
        ' return at least 1, and only an error leaves the default 0.
        Get_FileRowData = intKC + 1

        Exit Function

ErrorHandler:
    End Function

    'テキストファイルの内容を取得する関数
    Private Function OpenFile_TextFile(ByVal strTxtFileName As String) As Long
        Dim lngRowMax As Long = 0
        Dim strRowData As String = ""

        ' 100 slots, indexes 0 to 99. A 101st line raises an index error inside the Try, so a
        ' larger file reads as a failure (-1).
        ReDim rstrImpFileRowData(99)


        Try


            ' Read as UTF-8. Using closes the reader even when an error ends the loop early.
            Using srTextFile As New System.IO.StreamReader(strTxtFileName, System.Text.Encoding.UTF8)

                '1行目読み込み
                strRowData = srTextFile.ReadLine()

                'データがNothingになるまで繰り返し
                Do Until strRowData Is Nothing
                    rstrImpFileRowData(lngRowMax) = strRowData
                    lngRowMax = lngRowMax + 1
                    '次の行読み込み
                    strRowData = srTextFile.ReadLine()
                Loop

            End Using

        Catch ex As Exception
            ' -1 signals failure separately from 0, which ReadFile_PatchTxt treats as a file with
            ' no lines.
            strOnErrMsgText = ex.Message
            lngRowMax = -1

        End Try

        Return (lngRowMax)

    End Function

    '【機能】     テキストファイルを読み込んだ結果を返す
    '【引数】     (Input) strTxtFileName      : 定義ファイルのフルパス
    '【戻り値】   Boolean                     : 定義ファイル読み込み結果
    '【備考】     共通で使われます
    Private Function ReadFile_PatchTxt(ByVal strTxtFileName As String) As Boolean
        Dim lngRowMax As Long = 0, intRowNow As Integer = 0
        Dim strImptxtRowData As String = ""

        On Error GoTo ErrorHandler


        lngRowMax = OpenFile_TextFile(strTxtFileName)
        If (lngRowMax = -1) Then
            Return (False)
        ElseIf (lngRowMax = 0) Then
            'データが１件もない場合
            Return (False)
        End If

        For intRowNow = 0 To lngRowMax - 1
            If (intRowNow = 0) Then
                GoTo NextintRowNow
            End If
            strImptxtRowData = rstrImpFileRowData(intRowNow)

            If (strImptxtRowData = "") Then
                GoTo NextintRowNow
            End If

            ' Get_FileRowData returns 0 only after an error, so such a row is skipped.
            If (Get_FileRowData(strImptxtRowData) = 0) Then
                GoTo NextintRowNow
            End If

            updpPatchVerNo = rstrFileColValue(0)
            updpPatchUpDateTime = rstrFileColValue(1)

NextintRowNow:

        Next

        ' Returns True even if no data row was found. Check_NewUpdatePatch then stops on the empty
        ' version.
        Return (True)

ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "ReadFile_PatchTxt")
        ReadFile_PatchTxt = False
        Exit Function
    End Function

    '【機能】     更新用パッチ圧縮ファイルを特定のURLからダウンロードし、取得する関数
    '【引数】     (Input) strDownloadFile     : 保存するパス
    '【戻り値】   Boolean                 : 処理結果   true = 正常    false = エラー
    '【備考】
    Private Function Download_PacthZipFile(ByVal strDownloadFile As String) As Boolean

        Dim strDownLoadUrl As String = ""

        On Error GoTo ErrorHandler
        strDownLoadUrl = cnORCA_PUSHER_SUPPORT_DOWNLOADS_FOLDER_URL & cnORCA_PUSHER_UPDATE_PATCH_ZIP_FILE_NAME

        'ダウンロードする圧縮ファイルが存在すれば削除します
        If (UCase$(Dir(strDownloadFile)) <> "") Then
            My.Computer.FileSystem.DeleteFile(strDownloadFile)
        End If

        ' Uses the same delete, download and verify steps as the definition file, with a 20000 ms
        ' timeout. No protocol is set here, so it uses whatever ServicePointManager already holds,
        ' such as the TLS 1.2 set by Download_PacthTxtFile earlier in the process.
        My.Computer.Network.DownloadFile(strDownLoadUrl, strDownloadFile, "", "", True, 20000, True, FileIO.UICancelOption.DoNothing)

        If (UCase$(Dir(strDownloadFile)) = "") Then
            'パッチ圧縮ファイルダウンロードに失敗しました”
            MsgBox("更新パッチ圧縮ファイルのダウンロードに失敗しました", vbOKOnly + vbExclamation, "エラーメッセージ")
            Return (False)
        End If

        Return (True)

ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "Download_PacthZipFile")
        Return (False)

    End Function

    '【機能】     指定された圧縮ファイルを解凍する関数
    '【引数】     (Input) strZipFilePath      : 解凍ファイルのパス
    '【戻り値】   Boolean    : true = 正常   false = 異常
    '【備考】     共通で使われます
    Private Function UnZip_PatchFiles(ByVal strZipFilePath As String) As Boolean

        ' Extraction always goes to a fixed PatchArchives folder under the application path.
        Dim strUnZipNewDirPath As String = renveLinAppPath & "PatchArchives"


        On Error GoTo ErrorHandler


        '解凍保存ディレクトリにファイルが残っていればまず削除する
        If (Dir(strUnZipNewDirPath, FileAttribute.Directory) <> "") Then
            My.Computer.FileSystem.DeleteDirectory(strUnZipNewDirPath,
                                                   FileIO.UIOption.AllDialogs,
                                                   FileIO.RecycleOption.SendToRecycleBin,
                                                   FileIO.UICancelOption.DoNothing)
        End If

        'ディレクトリを作成する
        My.Computer.FileSystem.CreateDirectory(strUnZipNewDirPath)

        System.IO.Compression.ZipFile.ExtractToDirectory(strZipFilePath, strUnZipNewDirPath)


        Return (True)


ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "UnZip_PatchFiles")
        Return (False)

    End Function

    '新規パッチ適用の開始
    Public Function UpdateStart_NewPatch() As Boolean

        'パッチ適用実行ファイルのパスを取得する
        Dim strPatchCopyExePath As String = ""
        Dim strLocalZipFile As String = ""

        On Error GoTo ErrorHandler


        ' Both paths sit directly under renveLinAppPath. The zip is downloaded there and extracted
        ' into PatchArchives.
        strPatchCopyExePath = renveLinAppPath & cnORCA_PUSHER_PATCH_UPDATE_EXE
        strLocalZipFile = renveLinAppPath & cnORCA_PUSHER_UPDATE_PATCH_ZIP_FILE_NAME

        '圧縮ファイルを取得する
        If (Download_PacthZipFile(strLocalZipFile) = False) Then
            Return (False)
        End If

        '圧縮ファイルの解凍
        If (UnZip_PatchFiles(strLocalZipFile) = False) Then
            Return (False)
        End If

        'パッチ適用用実行ファイルがあるか確認する
        If (UCase$(Dir(strPatchCopyExePath)) = "") Then
            MsgBox("パッチ適用の実行ファイルが見つかりませんでした", vbOKOnly + vbExclamation, "エラーメッセージ")
            Return (False)
        End If

        'パッチ適用実行ファイルの起動
        Shell(strPatchCopyExePath, AppWinStyle.MinimizedFocus, False, -1)

        '終了
        Application.Exit()

        ' Shell is called with Wait False, so the patch program starts while Application.Exit asks
        ' this application to close. Application.Exit returns normally, so True still reaches the
        ' caller.
        Return (True)

ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "UpdateStart_NewPatch")
        Return (False)

    End Function

End Class
