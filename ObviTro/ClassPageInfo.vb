''' <summary>
''' All strings start as "" rather than Nothing, and Data starts as an empty array. Callers can read
''' Data.Length and compare strings without a Nothing check.
''' </summary>
Public Class ClassPageInfo
    ''' <summary>
    ''' 本頁語支
    ''' </summary>
    ''' <remarks></remarks>
    Public PageLangStr As String = ""
    ''' <summary>
    ''' 本頁編號
    ''' </summary>
    ''' <remarks></remarks>
    Public PageNdxStr As String = ""
    ''' <summary>
    ''' 後頁語支
    ''' </summary>
    ''' <remarks></remarks>
    Public LangStr As String = ""
    ''' <summary>
    ''' 後頁編號
    ''' </summary>
    ''' <remarks></remarks>
    Public NdxStr As String = ""
    ''' <summary>
    ''' 拼音
    ''' </summary>
    ''' <remarks></remarks>
    Public Pinyin As String = ""
    ''' <summary>
    ''' 台拼音
    ''' </summary>
    ''' <remarks></remarks>
    Public TwPinyin As String = ""
    ''' <summary>
    ''' 要列印之資料
    ''' </summary>
    ''' <remarks></remarks>
    Public Data() As ClassPrintSongTableDataType = {}
End Class
