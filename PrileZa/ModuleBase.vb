' Holds application-wide shared objects, settings and file names that other code reaches directly.
' Field initializers run in declaration order when the module is first used. App is declared above
' MyStr, which reads App.Relation, so that order must be kept. CantUserCharStr joins the
' characters not allowed in file names into one display string.
Option Strict Off

Imports System.Management

Module ModuleBase
    '取消時強迫關閉其他正在使用的Form
    '==========================================================================
    Public CpuKey As New ClassKey("Garvetia New HD Tools", 20)
    '辨別的Key 組
    '===============================
    Public App As New ClassApp("Relation")
    Public BaseVar As New ClassBaseVariables
    '放置顯示的名稱
    '===============================
    Public MySort As New ClassSortType
    '===============================
    Public IsCanClose As Boolean = True
    '放置設定值
    '===============================
    Public SingerType As New ClassSingerTypeText
    '放置顯示的 種類 英文文字
    '=============================
    Public LangNdx As New ClassLangNdx
    '放置顯示的語言存放位置
    '===============================
    Public MyStr As New ClassMyStrings(App.Relation)
    '自定函式處理多國語言問題
    '============================================================
    Public MyPinYin As New ClassPinYin
    '要使用.NET SDK的C:\WINDOWS\Microsoft.NET\Framework\v2.0.50727\ChineseConverter.dll
    '處理漢字轉中文問題
    '============================================
    Public MyFile As New ClassFileTools
    '===============================
    Public IsDccHD As Boolean = False
    '紀錄是否為DCC
    '===============================
    Public Da168Tools As New ClassDa168Tools
    'Da168相關函式
    '================================
    Public SongListFileName As String = "SONGLIST.TXT"
    Public MainMenuFileName As String = "MAINMENU.TXT"
    Public AppendFileName As String = "APPENDSL.TXT"
    '================================
    Public UdbBase As New ClassUdbBase
    '放置udb_base.csv 的 自定參數循環初始值
    '====================================
    Public ColumnData As New ClassColumnIndex
    '放置欄位提示參數
    '===========================
    Public MenuItemMaxCount As Integer = 2000
    '每頁預設最大歌數
    '================================
    Public TextEncode As Text.Encoding = Text.Encoding.GetEncoding(950)
    '檔案編解碼器
    '================================
    Public CantUserChar() As Char = {"\", "/", "*", "?", """", "<", ">", "|", "_", "&", ":"}
    '檔案不允許命名的符號
    '===============================
    Public ReadOnly Property CantUserCharStr(Optional ByVal TmpStr As String = " ") As String
        '緊接著上面的函式再合併到字串
        '=========================
        Get
            Dim I As Integer
            ' The result is built in the property name itself. Starting empty means the first
            ' character gets no separator in front of it.
            CantUserCharStr = ""
            For I = 0 To CantUserChar.Length - 1
                ' With the default " " the result is "\ / * ? " < > | _ & :". With "," it becomes
                ' "\,/,*,…", which is eleven characters joined by ten separators.
                If CantUserCharStr <> "" Then
                    '第一個不用加分號
                    CantUserCharStr = CantUserCharStr & TmpStr
                End If
                CantUserCharStr = CantUserCharStr & CantUserChar(I).ToString
            Next
            '=================================================
        End Get
    End Property
    ''' <summary>
    ''' Each form is created once, when the module is first used, and that same instance is shared
    ''' by all callers.
    ''' </summary>
    Public AboutFm As New FormAbout
    Public JoinSongFm As New FormJoinSong
    '加入歌曲 視窗模組
    '==============================================================================================
End Module
