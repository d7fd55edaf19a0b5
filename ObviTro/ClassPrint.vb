' Builds a printable page layout from a list of drawing elements, splits the song list into pages,
' and renders each page both to an on-screen preview bitmap and to a printer. Elements enter
' through ControlsAdd or LoadXml, and SaveXml writes them back as XML in list order. GetPageInfo
' must run after the elements and SongData are loaded, because ViewPaint and the PrintPage handler
' only read the PageInfo array it fills. The preview and the printer go through the same
' per-element ViewPaint calls, using the same page-sized bitmap and the PrinterArea margins set by
' SetPrinterPaper. Changes on the elements come back through OnChangeArrayListControlName and
' OnChangeArrayListControlValue.
Imports System.Xml

Public Class ClassPrint

    Public Sub New()
        ' The printer list is cached first so that later PrintName checks and the printable-area
        ' outline in ViewPaint have names to test. SetPrinterPaper then picks the paper and
        ' creates the first _ViewImage. PrinterArea already exists here because field initialisers
        ' run before the body of Sub New.
        ReGetAllPrintName(False)
        SetPrinterPaper()
    End Sub

#Region "設定標題文字(可判斷空字串)"
    ''' <summary>
    ''' 是否是空字串
    ''' </summary>
    ''' <remarks></remarks>
    Public ChangeTitleIsNull As Boolean = False
    ''' <summary>
    ''' 設定標題文字(可判斷空字串)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ChangeTitleText As String = ""
#End Region
#Region "設定頁尾文字(可判斷空字串)"
    ''' <summary>
    ''' 是否是空字串
    ''' </summary>
    ''' <remarks></remarks>
    Public ChangePageTailIsNull As Boolean = False
    ''' <summary>
    ''' 設定頁尾文字(可判斷空字串)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ChangePageTailText As String = ""
#End Region
#Region "列印"
    ''' <summary>
    ''' The PrintPage handler further down is bound to this document through WithEvents. Every Print
    ''' overload only sets the page range and then calls its Print method.
    ''' </summary>
    Public WithEvents PrintDocument1 As New System.Drawing.Printing.PrintDocument
#End Region
#Region "繪圖元件"
    ''' <summary>
    ''' List order is paint order, because ViewPaint and PrintPage draw the elements in sequence, so
    ''' later elements cover earlier ones. It is also the order in which SaveXml writes the
    ''' elements.
    ''' </summary>
    Private _Controls As New ArrayList
    ''' <summary>
    ''' 繪圖元件集合
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Controls() As ArrayList
        Get
            ' This returns the live list and not a copy. Items added or removed through it bypass
            ' ControlsAdd, so no change handlers are attached to them.
            Return _Controls
        End Get
    End Property
    ''' <summary>
    ''' 新增繪圖元件
    ''' </summary>
    ''' <param name="TmpObject"></param>
    ''' <remarks></remarks>
    Public Sub ControlsAdd(ByVal TmpObject As Object)
        ' A Nothing argument is ignored without raising any event.
        If IsNothing(TmpObject) = False Then
            Dim LocClassPrintLabel As New ClassPrintLabel
            Dim LocClassPrintImage As New ClassPrintImage
            Dim LocClassPrintSongTable As New ClassPrintSongTable
            ' The type is matched by its short name, not by reference. Only labels, images and
            ' song tables are accepted here. A ClassPrintTable, which ViewPaint can draw, can
            ' reach the list only through the Controls ArrayList itself.
            Dim LocTypeName As String = TmpObject.GetType.Name

            If LocTypeName = LocClassPrintLabel.GetType.Name Then
                ' The list stores a clone and never the caller's object, so later edits to the
                ' argument don't show up in the layout. The change handlers are attached to the
                ' clone.
                LocClassPrintLabel = TmpObject.Clone
                AddHandler LocClassPrintLabel.OnChangeName, AddressOf Change_ArrayListControlName
                AddHandler LocClassPrintLabel.OnChangeValue, AddressOf Change_ArrayListControlValue
                _Controls.Add(LocClassPrintLabel)
            ElseIf LocTypeName = LocClassPrintImage.GetType.Name Then
                LocClassPrintImage = TmpObject.Clone
                AddHandler LocClassPrintImage.OnChangeName, AddressOf Change_ArrayListControlName
                AddHandler LocClassPrintImage.OnChangeValue, AddressOf Change_ArrayListControlValue
                _Controls.Add(LocClassPrintImage)
            ElseIf LocTypeName = LocClassPrintSongTable.GetType.Name Then
                LocClassPrintSongTable = TmpObject.Clone
                AddHandler LocClassPrintSongTable.OnChangeName, AddressOf Change_ArrayListControlName
                AddHandler LocClassPrintSongTable.OnChangeValue, AddressOf Change_ArrayListControlValue
                _Controls.Add(LocClassPrintSongTable)
            End If
            ' This fires with the last element in the list, even when the argument's type was not
            ' accepted and nothing new was added.
            If _Controls.Count > 0 Then
                RaiseEvent OnChangeArrayListControlValue(_Controls.Item(_Controls.Count - 1), "", "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' 交換繪圖元件
    ''' </summary>
    ''' <param name="TmpSrcIndex"></param>
    ''' <param name="TmpDstIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ControlsSwap(ByVal TmpSrcIndex As Integer, ByVal TmpDstIndex As Integer) As Boolean
        ' LocIsOk is never changed, so the result is True in every case, whether or not the two
        ' elements were exchanged.
        Dim LocIsOk As Boolean = True
        ' Equal indexes and indexes outside 0 to Count-1 leave the list untouched and raise no
        ' event. For example, with 3 elements, ControlsSwap(0, 3) does nothing.
        If TmpSrcIndex <> TmpDstIndex AndAlso TmpSrcIndex >= 0 AndAlso TmpDstIndex >= 0 AndAlso TmpSrcIndex < _Controls.Count AndAlso TmpDstIndex < _Controls.Count Then
            Dim LocTmpControl As Object
            LocTmpControl = _Controls.Item(TmpSrcIndex)

            ' Exchanging positions also exchanges drawing order: the element moved to the higher
            ' index is painted on top.
            _Controls.Item(TmpSrcIndex) = _Controls.Item(TmpDstIndex)
            _Controls.Item(TmpDstIndex) = LocTmpControl
            ' Only the element now at the destination index is reported, with empty attribute name
            ' and value.
            RaiseEvent OnChangeArrayListControlValue(_Controls.Item(TmpDstIndex), "", "")
        End If
        Return LocIsOk
    End Function
#End Region

#Region "ArrayList繪圖元件改變 屬性值及名稱"
    Public Event OnChangeArrayListControlName(ByVal sender As Object, ByVal TmpName As String)
    ''' <summary>
    ''' An element that was removed from the list still has its handlers attached. The IndexOf test
    ''' drops its notifications instead of relaying them.
    ''' </summary>
    Private Sub Change_ArrayListControlName(ByVal Sender As Object, ByVal TmpNewName As String)
        Dim LocIndex As Integer = _Controls.IndexOf(Sender)
        If LocIndex > -1 Then
            RaiseEvent OnChangeArrayListControlName(Sender, TmpNewName)
        End If
    End Sub

    Public Event OnChangeArrayListControlValue(ByVal sender As Object, ByVal TmpAttribName As String, ByVal TmpAttribValue As Object)


    ''' <summary>
    ''' Same filter as for names: only elements still present in _Controls are passed on to
    ''' listeners.
    ''' </summary>
    Private Sub Change_ArrayListControlValue(ByVal Sender As Object, ByVal TmpAttribName As String, ByVal TmpAttribValue As Object)
        Dim LocIndex As Integer = _Controls.IndexOf(Sender)
        If LocIndex > -1 Then
            RaiseEvent OnChangeArrayListControlValue(Sender, TmpAttribName, TmpAttribValue)
        End If
    End Sub

#End Region
#Region "顯示影像"
    Private _ViewImage As Bitmap = Nothing
    ''' <summary>
    ''' Each read returns a new Bitmap that the caller owns, or Nothing before any page has been
    ''' painted. For example, a paper of 827 by 1169 at zoom 0.4 gives CInt(330.8) by CInt(467.6),
    ''' that is 331 by 468 pixels.
    ''' </summary>
    Public ReadOnly Property ViewImage() As Bitmap
        Get
            Dim LocBitmap As Bitmap = Nothing
            If IsNothing(_ViewImage) = False Then
                ' At zoom 1, a full copy is returned so that the caller can't dispose or draw on
                ' the internal preview bitmap.
                If ViewZoom = 1 Then
                    Return _ViewImage.Clone
                Else
                    LocBitmap = New Bitmap(_ViewImage, CInt(_ViewImage.Width * ViewZoom), CInt(_ViewImage.Height * ViewZoom))
                End If
            End If
            Return LocBitmap
        End Get
    End Property
#End Region
#Region "列印完成時引發事件"
    Public Event OnPrintOk(ByVal sender As Object)
#End Region
#Region "改變縮放比例事件OnChangeZoom(Byval Sender As Object,Byval NowZoom As Single)"
    Public Event OnChangeZoom(ByVal Sender As Object, ByVal NowZoom As Single)
#End Region
#Region "SongData"
    ''' <summary>
    ''' Rows are read from here by index when GetPageInfo builds the pages. Clearing or reloading
    ''' the songs has no effect on PageInfo until GetPageInfo runs again.
    ''' </summary>
    Public SongData As New ClassSongData
    Public Sub ItemRemoveAll()
        SongData.RemoveAll()
    End Sub

    Public Sub LoadSongData()
        SongData.SqlLoad()
    End Sub

#End Region
#Region "設定顯示縮放比例(預設0.4 範圍(0.2~5))"
    ''' <summary>
    ''' The zoom only affects the bitmap returned by ViewImage. The painting itself is always done
    ''' at paper size.
    ''' </summary>
    Private _ViewZoom As Double = 0.4
    Public Property ViewZoom() As Double
        Get
            Return _ViewZoom
        End Get
        Set(ByVal value As Double)
            ' A value outside 0.2 to 5 is dropped silently and no event fires. Setting the current
            ' value again still raises OnChangeZoom.
            If value >= 0.2 AndAlso value <= 5 Then
                _ViewZoom = value
                RaiseEvent OnChangeZoom(Me, CSng(_ViewZoom))
            End If
        End Set
    End Property
#End Region
#Region "顯示更新影像"
    ''' <summary>
    ''' The old preview is disposed before it is replaced, so callers must not keep references to
    ''' _ViewImage. The preview always starts from a blank bitmap the size of the current paper.
    ''' </summary>
    Public Sub ViewRefresh(Optional ByVal TmpIsChangeStr As Boolean = True)
        If IsNothing(_ViewImage) = False Then _ViewImage.Dispose()
        _ViewImage = New Bitmap(PrintDocument1.DefaultPageSettings.PaperSize.Width, PrintDocument1.DefaultPageSettings.PaperSize.Height)
        ViewPaint(TmpIsChangeStr)
    End Sub
#End Region

#Region "取得或設定目前使用印表機名稱"
    ''' <summary>
    ''' The margins and printable size here are in the same units as PaperSize, which is hundredths
    ''' of an inch. All element ViewPaint calls place themselves inside these bounds.
    ''' </summary>
    Private PrinterArea As New ClassPrintAreaInfo
    Private _AllPrintName() As String = {}
    ''' <summary>
    ''' Setting a name is ignored unless it matches a cached installed printer, ignoring case. A
    ''' printer added after the last ReGetAllPrintName call is refused until that list is read
    ''' again.
    ''' </summary>
    Public Property PrintName() As String
        Get
            Return PrintDocument1.PrinterSettings.PrinterName
        End Get
        Set(ByVal value As String)
            If _AllPrintName Is Nothing Then _AllPrintName = GetAllPrintName(False)
            If _AllPrintName Is Nothing = False Then
                If Array.IndexOf(ToUpper(_AllPrintName), value.ToUpper) >= 0 Then
                    PrintDocument1.PrinterSettings.PrinterName = value
                    ' A different printer can offer a different A4 entry and different margins, so
                    ' the paper, PrinterArea and preview bitmap are rebuilt every time the printer
                    ' changes.
                    SetPrinterPaper()
                End If
            End If
        End Set
    End Property
#End Region
#Region "設定印表機紙張為A4"
    Private Sub SetPrinterPaper()
        For Each ps As System.Drawing.Printing.PaperSize In PrintDocument1.PrinterSettings.PaperSizes
            ' The match is exact and case-sensitive. If the printer offers no paper named "A4",
            ' its current default paper is kept.
            If ps.PaperName.Equals("A4") Then
                PrintDocument1.DefaultPageSettings.PaperSize = ps
                Exit For
            End If
        Next
        PrinterArea.PageWidth = PrintDocument1.DefaultPageSettings.PaperSize.Width
        PrinterArea.PageHeight = PrintDocument1.DefaultPageSettings.PaperSize.Height

        PrinterArea.Left = PrintDocument1.DefaultPageSettings.PrintableArea.Left
        PrinterArea.Top = PrintDocument1.DefaultPageSettings.PrintableArea.Top
        ' Right and Bottom are stored as margin widths, not as edge coordinates. For example, a
        ' width of 827 with the printable area ending at 807 gives a right margin of 20.
        PrinterArea.Right = PrinterArea.PageWidth - PrintDocument1.DefaultPageSettings.PrintableArea.Right
        PrinterArea.Bottom = PrinterArea.PageHeight - PrintDocument1.DefaultPageSettings.PrintableArea.Bottom

        PrinterArea.Width = PrintDocument1.DefaultPageSettings.PrintableArea.Width
        PrinterArea.Height = PrintDocument1.DefaultPageSettings.PrintableArea.Height

        ' The preview bitmap is sized from the whole paper and not from the printable area. This
        ' lets element coordinates be measured from the paper's corner in both the preview and the
        ' print.
        _ViewImage = New Bitmap(PrintDocument1.DefaultPageSettings.PaperSize.Width, PrintDocument1.DefaultPageSettings.PaperSize.Height)
    End Sub
#End Region
#Region "取得所有印表機名稱"
    ''' <summary>
    ''' This reads the cache filled by ReGetAllPrintName and does not query the system. The
    ''' non-uppercase form returns the cached array itself, so changes a caller makes to it also
    ''' change the cache.
    ''' </summary>
    Public ReadOnly Property GetAllPrintName(Optional ByVal TmpToUpper As Boolean = False) As String()
        Get
            If TmpToUpper = False Then
                Return _AllPrintName
            Else
                Return ToUpper(_AllPrintName)
            End If
        End Get
    End Property
    ''' <summary>
    ''' This re-reads the installed printers into the cache and returns them. With no printers, the
    ''' cache becomes an empty array and not Nothing.
    ''' </summary>
    Public Function ReGetAllPrintName(Optional ByVal TmpToUpper As Boolean = False) As String()
        Dim LocCount As Integer = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count
        If LocCount > 0 Then
            ReDim _AllPrintName(LocCount - 1)
            ' Through ICollection: Mono's StringCollection.CopyTo(String(), Integer) throws NotImplementedException.
            CType(System.Drawing.Printing.PrinterSettings.InstalledPrinters, ICollection).CopyTo(_AllPrintName, 0)
        Else
            _AllPrintName = {}
        End If
        If TmpToUpper = False Then
            Return _AllPrintName
        Else
            Return ToUpper(_AllPrintName)
        End If
    End Function
    ''' <summary>
    ''' This always returns a new array, which is empty when the input is Nothing or empty, so
    ''' callers can pass the result to Array.IndexOf without a null check.
    ''' </summary>
    Private Function ToUpper(ByVal TmpStrs() As String) As String()
        Dim LocStrsUpper() As String = {}
        If IsNothing(TmpStrs) = False Then
            If TmpStrs.Length > 0 Then
                ReDim LocStrsUpper(TmpStrs.Length - 1)
                For i As Integer = 0 To TmpStrs.Length - 1
                    LocStrsUpper(i) = TmpStrs(i).ToUpper
                Next
            End If
        End If
        Return LocStrsUpper
    End Function
#End Region
#Region "設定分頁基本屬性TmpIsLangPaging:是否以語言做分頁  OtherPaging:其他分頁方式index(0:不啟用 1:代號 2:拼音 3:注音) TmpTitleColumn:標題欄位 如遇變換時強制換頁(0:不啟用 1:代號 2:拼音 3:注音 4:歌名)"
    Private IsLangPaging As Boolean = False
    ''' <summary>
    ''' 0 means off. Values 1 to 3 break pages when the code, the first TwPinyin letter or the first
    ''' Pinyin letter changes. GetPageInfo only applies this when IsLangPaging is True.
    ''' </summary>
    Private OtherPagingIndex As Integer = 0
    ''' <summary>
    ''' 0 means off. Values 1 to 5 insert a heading row whenever the code, the first TwPinyin
    ''' letter, the first Pinyin letter, the language, or the language plus code changes.
    ''' </summary>
    Private TitleColumnIndex As Integer = 0
    Public Sub SetPagingAttrib(ByVal TmpIsLangPaging As Boolean, ByVal TmpOtherPaging As Integer, ByVal TmpTitleColumn As Integer, Optional ByVal IsGetPageinfo As Boolean = False)
        IsLangPaging = TmpIsLangPaging
        ' Out-of-range values keep the previous setting instead of resetting it, so one bad
        ' argument does not turn off the other options.
        If TmpOtherPaging > -1 AndAlso TmpOtherPaging < 4 Then
            OtherPagingIndex = TmpOtherPaging
        End If
        ' The accepted range is 0 to 5, and 5 selects the combined language-and-code heading in
        ' GetPageInfo.
        If TmpTitleColumn > -1 AndAlso TmpTitleColumn < 6 Then
            TitleColumnIndex = TmpTitleColumn
        End If
        ' Pages are rebuilt only on request, so callers that pass False must call GetPageInfo
        ' themselves before painting.
        If IsGetPageinfo = True Then
            GetPageInfo()
        End If
        ' This is raised with the class itself as sender. It bypasses the _Controls membership
        ' filter used by the element relays.
        RaiseEvent OnChangeArrayListControlValue(Me, "", "")
    End Sub
#End Region
#Region "改變總頁數時引發事件"
    Public Event OnChangePageCount(ByVal sender As Object, ByVal TmpPageCount As Integer)
    Private _PageCount As Integer = 1
    Public Property PageCount() As Integer
        Get
            Return _PageCount
        End Get
        Set(ByVal value As Integer)
            ' A negative count is stored as 0, and the event fires only when the stored value
            ' actually changes.
            If value < 0 Then value = 0
            If _PageCount <> value Then
                _PageCount = value
                RaiseEvent OnChangePageCount(Me, _PageCount)
            End If
        End Set
    End Property
#End Region
#Region "改變顯視第幾頁時引發事件(從1開始計算)"
    Public Event OnChangeViewPageIndex(ByVal sender As Object, ByVal TmpPageIndex As Integer)
    ''' <summary>
    ''' When this is True, the preview always shows the first page's song rows, whatever
    ''' ViewPageIndex is. The labels still use ViewPageIndex.
    ''' </summary>
    Public IsOnlyOnePage As Boolean = False
    Private _ViewPageIndex As Integer = 1
    Public Property ViewPageIndex() As Integer
        Get
            Return _ViewPageIndex
        End Get
        Set(ByVal value As Integer)
            ' Only pages 1 to PageCount are accepted, so PageCount must already be correct before
            ' the page is chosen.
            If value > 0 AndAlso value <= PageCount Then
                _ViewPageIndex = value
                RaiseEvent OnChangeViewPageIndex(Me, _ViewPageIndex)
            End If
        End Set
    End Property
#End Region

#Region "取得所有分頁資訊"
    Private ActIndex As Integer = 0
    ''' <summary>
    ''' There is one entry per page. Each entry's Data holds exactly as many rows as the song table
    ''' has lines, with empty rows where the page ended early.
    ''' </summary>
    Public PageInfo() As ClassPageInfo = {}
    ''' <summary>
    ''' While GetPageInfo runs, this holds the index of the song it is placing, and RunStatic is
    ''' True until it returns.
    ''' </summary>
    Public RunIndex As Integer = 0
    Public RunStatic As Boolean = False
    ''' <summary>
    ''' The page height comes from the last ClassPrintSongTable in Controls: ItemUbound + 1 rows.
    ''' Songs are placed row by row. A page ends early when language or other paging sees a new key
    ''' on a row below the first. A heading row is inserted when the title key changes, and the same
    ''' song is retried on the next row. For example, with 3 rows, headings by language and songs
    ''' A,A,B,B,B, the pages are [hA,A1,A2], [hB,B1,B2] and [B3,blank,blank], which makes PageCount
    ''' 3.
    ''' </summary>
    Public Sub GetPageInfo()
        Dim LocMaxSongTableLineCount As Integer
        Dim LocIndex As Integer
        Dim LocColumnIndex As Integer
        Dim LocPageIndex As Integer
        Dim LocUbound As Integer


        Dim TmpClassSongTable As New ClassPrintSongTable
        Dim LocClassSongTableDataType As ClassPrintSongTableDataType
        Dim LocLangStr As String, LocTitleStr As String
        Dim SongNameStr As String, LocNdxStr As String
        Dim LocAddNewPage As Boolean, LocIsAddValue As Boolean

        RunStatic = True

        For LocIndex = 0 To Controls.Count - 1
            If Controls(LocIndex).GetType Is TmpClassSongTable.GetType Then
                TmpClassSongTable = Controls(LocIndex)
                LocMaxSongTableLineCount = TmpClassSongTable.ItemUbound + 1
            End If
        Next
        ' With no songs or no song table, PageInfo is emptied but PageCount is still 1, so the
        ' preview and printing see one page with no song rows.
        If SongData.Count > 0 AndAlso LocMaxSongTableLineCount > 0 Then
            ' Sized by the song count, grown when headings need more pages than there are songs,
            ' then trimmed after the loop to the pages actually built.
            ReDim PageInfo(SongData.Count - 1)

            ' LocColumnIndex is the song cursor. It starts at -1 because each row first advances
            ' it, and it is stepped back whenever a song could not be placed in the current row.
            LocPageIndex = -1
            LocClassSongTableDataType = New ClassPrintSongTableDataType
            LocLangStr = "" : LocNdxStr = ""
            SongNameStr = "" : LocTitleStr = ""
            LocIsAddValue = False : LocAddNewPage = False : LocColumnIndex = -1
            LocUbound = LocMaxSongTableLineCount - 1
            RunIndex = 0

            Do
                LocPageIndex += 1
                ' More pages than songs can occur when heading rows and early page breaks push
                ' songs down, so the array grows one page at a time.
                If LocPageIndex > PageInfo.Length - 1 Then ReDim Preserve PageInfo(LocPageIndex)

                PageInfo(LocPageIndex) = New ClassPageInfo
                ReDim Preserve PageInfo(LocPageIndex).Data(LocUbound)

                LocIsAddValue = False
                ' Every row gets a fresh empty entry first. Rows left after a page break, or after
                ' the last song, stay blank instead of holding Nothing.
                For i As Integer = 0 To LocUbound
                    PageInfo(LocPageIndex).Data(i) = New ClassPrintSongTableDataType
                    ' Once LocIsAddValue is set, the rest of this page is skipped and the cursor
                    ' stays put, so the song that caused the break starts the next page.
                    If LocIsAddValue = False Then
                        LocColumnIndex = LocColumnIndex + 1
                        RunIndex = LocColumnIndex
                        LocAddNewPage = False


                        If LocColumnIndex < SongData.Count Then
                            LocClassSongTableDataType = SongData.IndexToSongTableDataType(LocColumnIndex)
                            If IsLangPaging = True Then
                                ' The language key is updated even when it triggers a break. On
                                ' the next page the same song then matches the key on row 0 and is
                                ' not broken again. The comparison ignores case.
                                If LocLangStr.ToUpper <> LocClassSongTableDataType.LangValue.ToUpper Then
                                    LocLangStr = LocClassSongTableDataType.LangValue
                                    ' A change on the first row never breaks, because the page is
                                    ' already new.
                                    If i > 0 Then
                                        LocIsAddValue = True
                                        LocAddNewPage = True
                                    End If
                                End If
                                If OtherPagingIndex > 0 Then
                                    LocTitleStr = ""
                                    If OtherPagingIndex = 1 Then
                                        LocTitleStr = LocClassSongTableDataType.NdxValue
                                    ElseIf OtherPagingIndex = 2 Then
                                        If LocClassSongTableDataType.TwPinyinValue <> "" Then
                                            LocTitleStr = LocClassSongTableDataType.TwPinyinValue.Substring(0, 1)
                                        End If
                                    ElseIf OtherPagingIndex = 3 Then
                                        If LocClassSongTableDataType.PinyinValue <> "" Then
                                            LocTitleStr = LocClassSongTableDataType.PinyinValue.Substring(0, 1)
                                        End If
                                    End If
                                    ' Unlike the language test, this comparison is case-sensitive.
                                    ' An empty Pinyin or TwPinyin value counts as the key "".
                                    If LocTitleStr <> LocNdxStr Then
                                        LocNdxStr = LocTitleStr
                                        If i > 0 Then
                                            LocIsAddValue = True
                                            LocAddNewPage = True
                                        End If
                                    End If
                                End If
                            End If

                            ' Headings are skipped on a row that has just ended the page, so the
                            ' heading appears on the next page together with the song.
                            If TitleColumnIndex > 0 AndAlso LocIsAddValue = False Then
                                LocTitleStr = ""
                                Select Case TitleColumnIndex - 1
                                    Case 0 : LocTitleStr = LocClassSongTableDataType.NdxValue
                                    Case 1 : If LocClassSongTableDataType.TwPinyinValue <> "" Then LocTitleStr = LocClassSongTableDataType.TwPinyinValue.Substring(0, 1)
                                    Case 2 : If LocClassSongTableDataType.PinyinValue <> "" Then LocTitleStr = LocClassSongTableDataType.PinyinValue.Substring(0, 1)
                                    Case 3 : LocTitleStr = LocClassSongTableDataType.LangValue
                                    Case 4 : LocTitleStr = LocClassSongTableDataType.LangValue & "  " & LocClassSongTableDataType.NdxValue
                                End Select
                                ' The heading row takes the key text as its song name and is
                                ' marked Classify. The song itself is pushed to the next row
                                ' because LocAddNewPage is set.
                                If LocTitleStr <> SongNameStr Then
                                    SongNameStr = LocTitleStr
                                    PageInfo(LocPageIndex).Data(i).SongNameValue = LocTitleStr
                                    PageInfo(LocPageIndex).Data(i).DateTypeValue = ClassPrintSongTableDataEnum.Classify
                                    LocAddNewPage = True
                                End If
                            End If

                            ' Row 0 records the page's language and index values from the first
                            ' song considered for that page, even when row 0 turns out to be a
                            ' heading row.
                            If i = 0 Then
                                PageInfo(LocPageIndex).LangStr = LocClassSongTableDataType.LangValue
                                PageInfo(LocPageIndex).NdxStr = LocClassSongTableDataType.NdxValue
                                If LocClassSongTableDataType.PinyinValue <> "" Then
                                    PageInfo(LocPageIndex).Pinyin = LocClassSongTableDataType.PinyinValue.Substring(0, 1)
                                End If
                                If LocClassSongTableDataType.TwPinyinValue <> "" Then
                                    PageInfo(LocPageIndex).TwPinyin = LocClassSongTableDataType.TwPinyinValue.Substring(0, 1)
                                End If
                                LocTitleStr = ""
                                If OtherPagingIndex = 1 Then
                                    LocTitleStr = LocClassSongTableDataType.NdxValue
                                ElseIf OtherPagingIndex = 2 Then
                                    If LocClassSongTableDataType.TwPinyinValue <> "" Then
                                        LocTitleStr = LocClassSongTableDataType.TwPinyinValue.Substring(0, 1)
                                    End If
                                ElseIf OtherPagingIndex = 3 Then
                                    If LocClassSongTableDataType.PinyinValue <> "" Then
                                        LocTitleStr = LocClassSongTableDataType.PinyinValue.Substring(0, 1)
                                    End If
                                End If
                                PageInfo(LocPageIndex).PageLangStr = LocClassSongTableDataType.LangValue
                                ' PageNdxStr follows OtherPagingIndex and not TitleColumnIndex.
                                ' When other paging is off, it is "".
                                PageInfo(LocPageIndex).PageNdxStr = LocTitleStr
                            End If

                            ' A copy is stored so that later changes to the song data do not
                            ' change pages that are already built.
                            If LocAddNewPage = False Then
                                PageInfo(LocPageIndex).Data(i) = LocClassSongTableDataType.Clone
                            Else
                                ' The song was not placed, so the cursor goes back one. The next
                                ' row, or the next page when this page ended, takes the same song.
                                LocColumnIndex = LocColumnIndex - 1
                            End If
                        End If
                    End If
                Next
            Loop While LocColumnIndex < SongData.Count - 1

            ' This drops the unused slots left from sizing by song count, so that PageInfo.Length
            ' equals the number of pages.
            ReDim Preserve PageInfo(LocPageIndex)
            ' The backing fields are written directly, so OnChangePageCount and
            ' OnChangeViewPageIndex are not raised. Listeners must refresh after calling
            ' GetPageInfo.
            _PageCount = LocPageIndex + 1
        Else
            ReDim PageInfo(-1)
            _PageCount = 1
        End If

        RunStatic = False
        ActIndex = 0
        _ViewPageIndex = 1
    End Sub
#End Region

#Region "顯示(繪製在_ViewImage圖形變數)"
    ''' <summary>
    ''' This draws onto the existing _ViewImage without clearing it. ViewRefresh supplies a blank
    ''' bitmap first, while calling this directly paints over the previous contents.
    ''' </summary>
    Public Sub ViewPaint(Optional ByVal TmpIsChangeStr As Boolean = True)
        If Controls Is Nothing = False Then
            If Controls.Count > 0 Then
                Dim LocClassPrintLabel As New ClassPrintLabel
                Dim LocClassPrintTable As New ClassPrintTable
                Dim LocClassPrintImage As New ClassPrintImage
                Dim LocClassPrintSongTable As New ClassPrintSongTable
                Dim IsSongTable As Boolean = False
                Dim LocTextStr As String = ""

                Dim IsOnlyOne As Boolean
                Dim CntIndex As Integer
                Dim LocUbound As Integer

                For i As Integer = 0 To Controls.Count - 1
                    If Controls(i).GetType Is LocClassPrintLabel.GetType Then
                        LocClassPrintLabel = Controls(i)
                        LocTextStr = LocClassPrintLabel.Text
                        ' An override replaces the text of the elements named "TitleLabel" and
                        ' "TitleLabel1". It applies when the override text is non-empty, or when
                        ' the matching IsNull flag allows setting an empty text.
                        If LocClassPrintLabel.Name = "TitleLabel" AndAlso (ChangeTitleText <> "" OrElse ChangeTitleIsNull) Then LocClassPrintLabel.Text = ChangeTitleText
                        If LocClassPrintLabel.Name = "TitleLabel1" AndAlso (ChangePageTailText <> "" OrElse ChangePageTailIsNull) Then LocClassPrintLabel.Text = ChangePageTailText
                        ' With TmpIsChangeStr False, the placeholders are drawn literally, for
                        ' example "{Page}", which shows the layout as designed.
                        If TmpIsChangeStr = True AndAlso PageInfo.Length > 0 Then
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{Lang}", PageInfo(ViewPageIndex - 1).PageLangStr)
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{Ndx}", PageInfo(ViewPageIndex - 1).PageNdxStr)
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{Page}", CStr(ViewPageIndex))
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{All Page}", CStr(_PageCount))
                            ' The label's Tag is used as the format string for today's date.
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{Date}", Format(DateTime.Today, LocClassPrintLabel.Tag))
                        End If

                        LocClassPrintLabel.ViewPaint(_ViewImage, PrinterArea)

                        ' The label's stored text is restored after drawing, so the overrides and
                        ' placeholders never end up in the saved layout.
                        LocClassPrintLabel.Text = LocTextStr
                    ElseIf Controls(i).GetType Is LocClassPrintTable.GetType Then
                        LocClassPrintTable = Controls(i)
                        LocClassPrintTable.ViewPaint(_ViewImage, PrinterArea)
                    ElseIf Controls(i).GetType Is LocClassPrintImage.GetType Then
                        LocClassPrintImage = Controls(i)
                        LocClassPrintImage.ViewPaint(_ViewImage, PrinterArea)
                    ElseIf Controls(i).GetType Is LocClassPrintSongTable.GetType Then
                        IsSongTable = True
                        LocClassPrintSongTable = Controls(i)
                        ' The song table is cleared first, so with no pages it is painted empty
                        ' instead of showing rows from an earlier page.
                        LocClassPrintSongTable.ItemClear()
                        If PageInfo.Length > 0 Then
                            IsOnlyOne = IsOnlyOnePage
                            If IsOnlyOne = True Then
                                CntIndex = 0
                            Else
                                CntIndex = ViewPageIndex - 1
                            End If

                            LocUbound = PageInfo(CntIndex).Data.Length - 1
                            If LocUbound > -1 Then
                                For x As Integer = 0 To LocUbound
                                    LocClassPrintSongTable.Item(x) = PageInfo(CntIndex).Data(x)
                                Next
                            End If
                        End If
                        LocClassPrintSongTable.ViewPaint(_ViewImage, PrinterArea)
                    End If
                Next
            End If
        End If
        ' The dashed outline marks the printer's printable area on the preview only. It is drawn
        ' only when a printer is installed and selected. The 1-unit offset and 2-wide pen place
        ' the line at the area's edge.
        If _AllPrintName.Length > 0 AndAlso PrintDocument1.PrinterSettings.PrinterName <> "" Then
            Dim LocGraphics As Graphics = Graphics.FromImage(_ViewImage)
            Dim LocLeft As Integer, LocTop As Integer
            LocLeft = CInt(PrinterArea.Left - 1)
            LocTop = CInt(PrinterArea.Top - 1)
            Dim LocWidth As Integer, LocHeight As Integer
            LocWidth = CInt(PrinterArea.Width)
            LocHeight = CInt(PrinterArea.Height)

            Dim LocPen As New Pen(Color.Silver, 2)
            LocPen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
            LocGraphics.DrawRectangle(LocPen, LocLeft, LocTop, LocWidth, LocHeight)
            LocPen.Dispose()
            LocGraphics.Dispose()

        End If

    End Sub
#End Region
#Region "列印"
    ''' <summary>
    ''' With IsPrintOnePage, each page is sent as its own print job. Otherwise one job runs from
    ''' page 1 to PageCount, with the PrintPage handler advancing the page index itself.
    ''' </summary>
    Public Sub Print()
        If PageCount > 0 Then
            If IsPrintOnePage = True Then
                For i As Integer = 1 To PageCount
                    _PrintPageIndex = i
                    PrintDocument1.Print()
                Next
            Else
                IsPrintBegin = 1
                IsPrintEnd = PageCount
                _PrintPageIndex = 1
                PrintDocument1.Print()
            End If
            ' This is raised after PrintDocument1.Print returns, once for the whole call and not
            ' once per job.
            RaiseEvent OnPrintOk(Me)
        End If
    End Sub
    Public Sub Print(ByVal TmpPageIndex As Integer)
        ' An index outside 1 to PageCount prints nothing and raises no OnPrintOk.
        If PageCount > 0 AndAlso TmpPageIndex > 0 AndAlso TmpPageIndex <= PageCount Then
            IsPrintBegin = TmpPageIndex
            IsPrintEnd = TmpPageIndex
            _PrintPageIndex = TmpPageIndex
            PrintDocument1.Print()
            RaiseEvent OnPrintOk(Me)
        End If
    End Sub
    Public Sub Print(ByVal TmpBeginIndex As Integer, ByVal TmpEndIndex As Integer)
        Dim TmpIndex As Integer = 0

        ' A reversed range is put in order, so Print(5, 2) prints pages 2 to 5.
        If TmpBeginIndex > TmpEndIndex Then
            TmpIndex = TmpBeginIndex
            TmpBeginIndex = TmpEndIndex
            TmpEndIndex = TmpIndex
        End If
        ' The range must lie inside 1 to PageCount after ordering. Otherwise nothing prints and
        ' OnPrintOk is not raised.
        If PageCount > 0 AndAlso TmpBeginIndex > 0 AndAlso TmpEndIndex <= PageCount Then
            If IsPrintOnePage = True Then
                For i As Integer = TmpBeginIndex To TmpEndIndex
                    _PrintPageIndex = i
                    PrintDocument1.Print()
                Next
            Else
                IsPrintBegin = TmpBeginIndex
                IsPrintEnd = TmpEndIndex
                _PrintPageIndex = TmpBeginIndex
                PrintDocument1.Print()
            End If

            RaiseEvent OnPrintOk(Me)
        End If
    End Sub

    ''' <summary>
    ''' This is the 1-based page that the next PrintPage call renders. It is set before each
    ''' PrintDocument1.Print and advanced by the handler in continuous mode.
    ''' </summary>
    Private _PrintPageIndex As Integer = -1
    Public ReadOnly Property PrintPageIndex() As Integer
        Get
            Return _PrintPageIndex
        End Get
    End Property
    ''' <summary>
    ''' True means one print job per page, and PrintPage always reports no further pages.
    ''' </summary>
    Public IsPrintOnePage As Boolean = False
    Public IsPrintBegin As Integer = 0
    ''' <summary>
    ''' This is the last page of a continuous job. PrintPage stops once the page index passes it.
    ''' </summary>
    Public IsPrintEnd As Integer = 0

    ''' <summary>
    ''' This is called once per printed page. It rebuilds the same label, table, image and
    ''' song-table drawing as ViewPaint, for the page in _PrintPageIndex.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        If Controls Is Nothing = False Then
            If Controls.Count > 0 Then
                Dim LocClassPrintLabel As New ClassPrintLabel
                Dim LocClassPrintTable As New ClassPrintTable
                Dim LocClassPrintImage As New ClassPrintImage
                Dim LocClassPrintSongTable As New ClassPrintSongTable
                Dim LocTextStr As String = ""

                Dim LocIndex As Integer
                Dim LocUbound As Integer
                ' The page is painted by the preview's code into a page-sized bitmap, since Mono
                ' draws text on the printer's Graphics larger than shapes.
                Dim LocPage As New Bitmap(PrintDocument1.DefaultPageSettings.PaperSize.Width, PrintDocument1.DefaultPageSettings.PaperSize.Height)

                For i As Integer = 0 To Controls.Count - 1
                    If Controls(i).GetType Is LocClassPrintLabel.GetType Then
                        LocClassPrintLabel = Controls(i)
                        LocTextStr = LocClassPrintLabel.Text
                        If LocClassPrintLabel.Name = "TitleLabel" AndAlso (ChangeTitleText <> "" OrElse ChangeTitleIsNull) Then LocClassPrintLabel.Text = ChangeTitleText
                        If LocClassPrintLabel.Name = "TitleLabel1" AndAlso (ChangePageTailText <> "" OrElse ChangePageTailIsNull) Then LocClassPrintLabel.Text = ChangePageTailText
                        ' The placeholder page is _PrintPageIndex, which must be between 1 and
                        ' PageInfo.Length whenever PageInfo holds pages.
                        If PageInfo.Length > 0 Then
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{Lang}", PageInfo(_PrintPageIndex - 1).PageLangStr)
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{Ndx}", PageInfo(_PrintPageIndex - 1).PageNdxStr)
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{Page}", CStr(_PrintPageIndex))
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{All Page}", CStr(_PageCount))
                            LocClassPrintLabel.Text = LocClassPrintLabel.Text.Replace("{Date}", Format(DateTime.Today, LocClassPrintLabel.Tag))
                        End If

                        LocClassPrintLabel.ViewPaint(LocPage, PrinterArea)

                        LocClassPrintLabel.Text = LocTextStr
                    ElseIf Controls(i).GetType Is LocClassPrintTable.GetType Then
                        LocClassPrintTable = Controls(i)
                        LocClassPrintTable.ViewPaint(LocPage, PrinterArea)
                    ElseIf Controls(i).GetType Is LocClassPrintImage.GetType Then
                        LocClassPrintImage = Controls(i)
                        LocClassPrintImage.ViewPaint(LocPage, PrinterArea)
                    ElseIf Controls(i).GetType Is LocClassPrintSongTable.GetType Then
                        LocClassPrintSongTable = Controls(i)
                        LocClassPrintSongTable.ItemClear()
                        ' Unlike the preview, an out-of-range page index leaves the song table
                        ' undrawn here instead of being painted empty.
                        If PageCount > 0 AndAlso _PrintPageIndex > 0 AndAlso _PrintPageIndex <= PageCount Then
                            LocIndex = _PrintPageIndex - 1

                            LocUbound = PageInfo(LocIndex).Data.Length - 1
                            If LocUbound > -1 Then
                                For y As Integer = 0 To LocUbound
                                    LocClassPrintSongTable.Item(y) = PageInfo(LocIndex).Data(y)
                                Next
                            End If

                            LocClassPrintSongTable.ViewPaint(LocPage, PrinterArea)
                        End If
                    End If
                Next
                ' The printer gets a copy that it alone holds: Mono's printer surface keeps reading the
                ' drawn image, and the paint code leaves Graphics open on LocPage.
                Using LocCopy As New Bitmap(LocPage)
                    ' The printer's origin is at the hard margins, so the image is shifted back by
                    ' them to put its corner on the paper's corner. Its width and height are given
                    ' in page units, so an 827 by 1169 bitmap covers 8.27 by 11.69 inches.
                    e.Graphics.DrawImage(LocCopy, -PrintDocument1.DefaultPageSettings.HardMarginX, -PrintDocument1.DefaultPageSettings.HardMarginY, LocPage.Width, LocPage.Height)
                End Using
                ' In continuous mode the index moves to the next page before the stop test. For
                ' example, after page 3 with IsPrintEnd 3, the index becomes 4 and the job ends.
                If IsPrintOnePage = False Then
                    _PrintPageIndex = _PrintPageIndex + 1
                End If
                If IsPrintOnePage = True OrElse (IsPrintOnePage = False And _PrintPageIndex > IsPrintEnd) Then
                    e.HasMorePages = False
                Else
                    e.HasMorePages = True
                End If
            End If
        End If
    End Sub
#End Region
#Region "檔案存取"
    ''' <summary>
    ''' The style file being edited: Open and Save As set it, Save writes to it.
    ''' </summary>
    Public Property FilePath As String = ""

#Region "存入XML格式檔案"
    ''' <summary>
    ''' Each element writes its own XmlElement, which is read late-bound through Object and imported
    ''' into one Root element in list order. The file is written as indented UTF-16, and the writer
    ''' closes the file.
    ''' </summary>
    Public Sub SaveXml(ByVal PathFileName As String)
        Dim MaxIndex As Integer = Controls.Count - 1
        Dim TmpObject As Object

        Dim MyXmlDoc As New XmlDocument
        Dim MyXmlNode As XmlNode = MyXmlDoc.CreateElement("Root")

        For i As Integer = 0 To MaxIndex
            TmpObject = Controls(i)
            MyXmlNode.AppendChild(MyXmlDoc.ImportNode(TmpObject.XmlElement, True))
        Next

        MyXmlDoc.AppendChild(MyXmlNode)

        Dim XmlWriterSettings As New XmlWriterSettings
        XmlWriterSettings.Encoding = System.Text.Encoding.Unicode
        XmlWriterSettings.Indent = True
        XmlWriterSettings.NewLineHandling = NewLineHandling.None
        XmlWriterSettings.CloseOutput = True

        Dim MyXmlWriter As XmlWriter = XmlWriter.Create(PathFileName, XmlWriterSettings)
        MyXmlDoc.Save(MyXmlWriter)
        MyXmlWriter.Close()

    End Sub
#End Region
#Region "讀取XML格式檔案"
    ''' <summary>
    ''' A missing file leaves the current elements as they are. An existing file replaces the whole
    ''' list before parsing, so the old elements are dropped even if the file holds none.
    ''' </summary>
    Public Sub LoadXml(ByVal PathFileName As String)
        If System.IO.File.Exists(PathFileName) Then
            _Controls = New ArrayList

            Dim MyXmlDoc As New XmlDocument
            ' With no resolver, the load does not fetch external resources named in the file, such
            ' as DTDs.
            MyXmlDoc.XmlResolver = Nothing
            MyXmlDoc.Load(PathFileName)

            ' If the document has no Root element, the element is Nothing and XmlToControl adds
            ' nothing, which leaves an empty list.
            XmlToControl(MyXmlDoc.Item("Root"))
        End If
    End Sub
#End Region
#Region "XML設定此物件"
    ''' <summary>
    ''' This appends without clearing the list, so a direct call adds to the existing elements.
    ''' Children are matched to element types by name, ignoring case. Unknown child names, including
    ''' table elements, are skipped.
    ''' </summary>
    Public Sub XmlToControl(ByRef TmpXmlElement As XmlElement)
        Dim MyIndex As Integer
        Dim ControlName As String, Max As Integer


        If Not IsNothing(TmpXmlElement) Then
            Max = TmpXmlElement.ChildNodes.Count - 1
            ControlName = ""
            Dim ClassPrintLabel As New ClassPrintLabel
            Dim ClassPrintImage As New ClassPrintImage
            Dim ClassPrintSongTable As New ClassPrintSongTable
            If Max >= 0 Then
                For MyIndex = 0 To Max
                    ControlName = TmpXmlElement.ChildNodes(MyIndex).Name
                    Select Case ControlName.ToUpper
                        Case ClassPrintLabel.GetType.Name.ToUpper
                            ClassPrintLabel = New ClassPrintLabel
                            ClassPrintLabel.FromXmlElement(TmpXmlElement.ChildNodes(MyIndex))
                            ' ControlsAdd clones again and attaches the change handlers. Each
                            ' element added here also raises OnChangeArrayListControlValue.
                            ControlsAdd(ClassPrintLabel.Clone)
                        Case ClassPrintImage.GetType.Name.ToUpper
                            ClassPrintImage = New ClassPrintImage
                            ClassPrintImage.FromXmlElement(TmpXmlElement.ChildNodes(MyIndex))
                            ControlsAdd(ClassPrintImage.Clone)
                        Case ClassPrintSongTable.GetType.Name.ToUpper
                            ClassPrintSongTable = New ClassPrintSongTable
                            ClassPrintSongTable.FromXmlElement(TmpXmlElement.ChildNodes(MyIndex))
                            ControlsAdd(ClassPrintSongTable.Clone)
                    End Select
                Next
            End If
        End If
    End Sub
#End Region

#End Region

End Class
