''' <summary>
''' Sorts two to four parallel arrays in place and keeps row i of every array together. SrcData is
''' the main key, ties are broken by SrcData2, and any later arrays are only carried along.
''' </summary>
Public Class ClassSortType

    ''' <summary>
    ''' IComparer【正向】的排序種類：Add (+,升冪), Decrease(-,降冪)
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SortModeEnum
        ''' <summary>
        ''' These values double as comparison results. An item whose Compare against the pivot
        ''' equals SortMode belongs after it, and one equal to -SortMode belongs before it.
        ''' </summary>
        [Add] = 1 ' 升冪
        Decrease = -1 '降冪
    End Enum
    ''' <summary>
    ''' 排序的語系(可制定排序的語系,由上而下分別為:繁體語音順序,繁體筆劃順序,簡體語音順序,簡體筆劃順序,日文筆劃順序)
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TypeEnum
        '--------------------------------------------------
        '「繁體中文排序」
        '繁體,語音順序 = &H30404
        '繁體,筆劃順序 = &H404
        '「簡體中文」
        '簡體,語音順序 = &H804
        '簡體,筆劃順序 = &H20804
        '「日文」
        '日文,筆劃順序 = &H411
        '--------------------------------------------------
        TW_Phonetic = &H30404
        TW_Stroke = &H404
        CN_Phonetic = &H804
        CN_Stroke = &H20804
        JP_Stroke = &H411
    End Enum

    ''' <summary>
    ''' The CompareInfo of a TypeEnum culture. A sort culture the runtime lacks (Mono has no
    ''' &H30404 or &H20804) falls back to its base language's culture (&H404, &H804).
    ''' </summary>
    Public Shared Function GetCompareInfo(ByVal Culture As Integer) As Globalization.CompareInfo
        Try
            Return Globalization.CompareInfo.GetCompareInfo(Culture)
        Catch ex As Globalization.CultureNotFoundException
            Return Globalization.CompareInfo.GetCompareInfo(Culture And &HFFFF)
        End Try
    End Function

    '--------[各種順序]-----------------------------------------
    ''' <summary>
    '''【可反轉順序】正向排序
    ''' </summary>
    ''' <remarks></remarks>
    Public SortReverserIComparer As New mySortReverserClass
    ''' <summary>
    ''' 【可反轉順序】反向排序
    ''' </summary>
    ''' <remarks></remarks>
    Public SortIComparer As New mySortClass
    ''' <summary>
    '''【可反轉順序】正向數值排序
    ''' </summary>
    ''' <remarks></remarks>
    Public SortReverserIComparerNumeric As New mySortReverserClassNumeric
    ''' <summary>
    ''' 【可反轉順序】反向數值排序
    ''' </summary>
    ''' <remarks></remarks>
    Public SortIComparerNumeric As New mySortClassNumeric

    ''' <summary>
    ''' 取得排序種類
    ''' </summary>
    ''' <remarks></remarks>
    Private _TypeNames() As String
    ''' <summary>
    ''' 取得排序種類
    ''' </summary>
    ''' <remarks></remarks>
    Private _TypeValues() As Integer

    Public Sub New()

        Dim EnumArray As Array = [Enum].GetValues(GetType(TypeEnum))
        ReDim _TypeNames(EnumArray.Length - 1)
        ReDim _TypeValues(EnumArray.Length - 1)

        For J As Integer = 0 To EnumArray.Length - 1
            ' Names are stored uppercased so TypeStr can match after uppercasing its input.
            _TypeNames(J) = EnumArray(J).ToString.ToUpper
            _TypeValues(J) = CInt(EnumArray(J))
        Next

        ' Names and values are sorted together, so index k of _TypeNames still pairs with index k
        ' of _TypeValues. The resulting order is CN_PHONETIC, CN_STROKE, JP_STROKE, TW_PHONETIC,
        ' TW_STROKE.
        Array.Sort(_TypeNames, _TypeValues)

    End Sub
    ''' <summary>
    ''' 取得排序種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TypeNames() As String()
        Get
            ' The field array itself is returned. Changing its elements changes what TypeStr
            ' matches and reports.
            Return _TypeNames
        End Get
    End Property
    ''' <summary>
    ''' 取得排序種類數值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TypeValues() As Integer()
        Get
            Return _TypeValues
        End Get
    End Property

    ''' <summary>
    ''' 排序的方式
    ''' </summary>
    ''' <remarks></remarks>
    Private _Type As TypeEnum = TypeEnum.TW_Stroke
    ''' <summary>
    ''' 設定排序方式
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Type() As TypeEnum
        Get
            Return _Type
        End Get
        Set(ByVal value As TypeEnum)
            _Type = value
            ' The enum value is passed to GetCompareInfo as a culture identifier, so any new
            ' TypeEnum member must be an identifier that method accepts. All three CompareInfo
            ' fields are refreshed together so the sorts use the same rules.
            SortIComparer.myComp = GetCompareInfo(_Type)
            SortReverserIComparer.myComp = GetCompareInfo(_Type)
            myComp = GetCompareInfo(_Type)
        End Set
    End Property
    ''' <summary>
    ''' 設定排序方式
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property TypeStr() As String
        Get
            Dim Ret As String = ""
            Dim nIdx As Integer
            nIdx = Array.IndexOf(_TypeValues, CInt(_Type))
            ' A _Type value that is not one of the enum members gives an empty string.
            If nIdx < 0 Then
                Ret = ""
            Else
                Ret = _TypeNames(nIdx)
            End If
            Return Ret
        End Get
        Set(ByVal value As String)
            Dim nIdx As Integer
            ' The input is trimmed and uppercased, so " tw_stroke " selects TW_Stroke. An unknown
            ' name leaves the current type unchanged without error, and Nothing throws on Trim.
            nIdx = Array.IndexOf(_TypeNames, value.Trim.ToUpper)
            If nIdx >= 0 Then
                _Type = _TypeValues(nIdx)
                SortIComparer.myComp = GetCompareInfo(_Type)
                SortReverserIComparer.myComp = GetCompareInfo(_Type)
                myComp = GetCompareInfo(_Type)
            End If
        End Set
    End Property
    ''' <summary>
    ''' 快速排序法 
    ''' 第一筆排序主要以字串，第二筆以數值遞增
    ''' </summary>
    ''' <param name="SrcData"></param>
    ''' <param name="SrcData2"></param>
    ''' <remarks></remarks>
    Public Sub Sort2(ByRef SrcData As Object, ByRef SrcData2 As Object)
        ' SrcData2 goes through the same CompareInfo text comparison as the main key, so numbers
        ' in it order as text: 10 sorts before 9 when ascending. Every array must be zero-based
        ' with at least UBound(SrcData) + 1 elements. An empty SrcData (UBound -1) returns
        ' unchanged.
        QuickSort2(SrcData, SrcData2, 0, UBound(SrcData))
    End Sub
    ''' <summary>
    ''' 快速排序法
    ''' </summary>
    ''' <param name="SrcData"></param>
    ''' <param name="SrcData2"></param>
    ''' <param name="SrcData3"></param>
    ''' <remarks></remarks>
    Public Sub Sort2(ByRef SrcData As Object, ByRef SrcData2 As Object, ByRef SrcData3 As Object)
        Dim TypeName As String = SrcData.GetType.ToString
        ' Only this three-array overload has a numeric path, and only for a one-dimensional
        ' Integer array. Any other numeric array type falls through to the text comparison.
        If TypeName = "System.Int32[]" Then
            '對 Array 進行 Cast , 以改善 Array 於排序速度。
            Call QuickSort2Int32(SrcData, SrcData2, SrcData3, 0, UBound(SrcData))
        Else
            '一般文字態
            Call QuickSort2(SrcData, SrcData2, SrcData3, 0, UBound(SrcData))
        End If
    End Sub
    ''' <summary>
    ''' 快速排序法
    ''' </summary>
    ''' <param name="SrcData"></param>
    ''' <param name="SrcData2"></param>
    ''' <param name="SrcData3"></param>
    ''' <param name="SrcData4"></param>
    ''' <remarks></remarks>
    Public Sub Sort2(ByRef SrcData As Object, ByRef SrcData2 As Object, ByRef SrcData3 As Object, ByRef SrcData4 As Object)
        QuickSort2(SrcData, SrcData2, SrcData3, SrcData4, 0, UBound(SrcData))
    End Sub

    ''' <summary>
    ''' Until Type or TypeStr is assigned, the sorts compare with TW_Phonetic rules, while Type
    ''' reports TW_Stroke.
    ''' </summary>
    Private myComp As System.Globalization.CompareInfo = GetCompareInfo(CInt(TypeEnum.TW_Phonetic))
    Public SortMode As SortModeEnum = SortModeEnum.Add
    Public Sort2Mode As SortModeEnum = SortModeEnum.Add
    ''' <summary>
    ''' 快速排序法
    ''' </summary>
    ''' <param name="SrcData"></param>
    ''' <param name="SrcData2"></param>
    ''' <param name="sortLeft"></param>
    ''' <param name="sortRight"></param>
    ''' <remarks></remarks>
    Private Sub QuickSort2(ByRef SrcData As Object, ByRef SrcData2 As Object, ByVal sortLeft As Integer, ByVal sortRight As Integer)
        If sortLeft < sortRight Then
            Dim i, middle As Integer, temp, _
                temp2 As Object
            middle = (sortLeft + sortRight) \ 2
            ' The pivot keys are copied before any swap, so moving the middle element during
            ' partitioning does not change what the scans compare against.
            temp = SrcData(middle)
            ' temp2 is consulted only when the main key compares equal to the pivot. Sort2Mode
            ' sets the direction of this tie-break independently of SortMode.
            temp2 = SrcData2(middle)
            i = sortLeft
            ' 指向數列最前面的元素
            Dim j As Integer = sortRight ' j 指向數列最末面的元素
            ' The scans have no bounds check. They stop at the pivot, or at an element swapped in
            ' the previous pass, because such an element never ranks strictly before or after the
            ' pivot keys.
            Do While i < j
                ' 若 i < j, 表示尚未切割到數列中間的元素
                Do While myComp.Compare(SrcData(i), temp) = -SortMode OrElse (myComp.Compare(SrcData(i), temp) = 0 AndAlso myComp.Compare(SrcData2(i), temp2) = -Sort2Mode)
                    ' 將 i 指標往右移動, 直到 temp 項不大於 i 指標項,或是已判斷到數列的中央
                    i = i + 1
                Loop
                ' Both scans test for equality with SortMode or -SortMode, so they rely on Compare
                ' returning exactly -1, 0 or 1. With Add (1) this scan moves left past keys
                ' ranking after the pivot; with Decrease (-1) it moves past keys ranking before
                ' it.
                Do While myComp.Compare(SrcData(j), temp) = SortMode OrElse (myComp.Compare(SrcData(j), temp) = 0 AndAlso myComp.Compare(SrcData2(j), temp2) = Sort2Mode)
                    ' 將 j 指標往左移動, 直到 temp 項不小於 j 指標項,或是已判斷到數列的中央
                    j = j - 1
                Loop
                If i <= j Then
                    ' 若 i <= j, 表示數列中的第 i 及 j 個元素,其值大於 temp, 故針對值做交換
                    Dim t As Object = SrcData(i)
                    SrcData(i) = SrcData(j)
                    SrcData(j) = t
                    ' Every array is swapped at the same i and j, which is what keeps the rows
                    ' aligned.
                    t = SrcData2(i)
                    SrcData2(i) = SrcData2(j)
                    SrcData2(j) = t
                    i = i + 1
                    ' 將下一個數列個元素納入左切割
                    j = j - 1
                    ' 將前一個數列個元素納入右切割
                End If
            Loop
            ' 若 i >= j, 代表切割已完成
            If j < middle Then
                ' Both sides are sorted in either branch. The test on middle only decides which
                ' call runs first.
                QuickSort2(SrcData, SrcData2, sortLeft, j)
                QuickSort2(SrcData, SrcData2, i, sortRight)
            Else
                QuickSort2(SrcData, SrcData2, i, sortRight)
                QuickSort2(SrcData, SrcData2, sortLeft, j)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 快速排序法
    ''' </summary>
    ''' <param name="SrcData"></param>
    ''' <param name="SrcData2"></param>
    ''' <param name="SrcData3"></param>
    ''' <param name="sortLeft"></param>
    ''' <param name="sortRight"></param>
    ''' <remarks></remarks>
    Private Sub QuickSort2(ByRef SrcData As Object, ByRef SrcData2 As Object, ByRef SrcData3 As Object, ByVal sortLeft As Integer, ByVal sortRight As Integer)
        If sortLeft < sortRight Then
            Dim i, middle As Integer, temp, _
                temp2 As Object
            middle = (sortLeft + sortRight) \ 2
            temp = SrcData(middle)
            temp2 = SrcData2(middle)
            i = sortLeft
            ' 指向數列最前面的元素
            Dim j As Integer = sortRight ' j 指向數列最末面的元素
            Do While i < j
                ' 若 i < j, 表示尚未切割到數列中間的元素
                Do While myComp.Compare(SrcData(i), temp) = -SortMode OrElse (myComp.Compare(SrcData(i), temp) = 0 AndAlso myComp.Compare(SrcData2(i), temp2) = -Sort2Mode)
                    ' 將 i 指標往右移動, 直到 temp 項不大於 i 指標項,或是已判斷到數列的中央
                    i = i + 1
                Loop
                Do While myComp.Compare(SrcData(j), temp) = SortMode OrElse (myComp.Compare(SrcData(j), temp) = 0 AndAlso myComp.Compare(SrcData2(j), temp2) = Sort2Mode)
                    ' 將 j 指標往左移動, 直到 temp 項不小於 j 指標項,或是已判斷到數列的中央
                    j = j - 1
                Loop
                If i <= j Then
                    ' 若 i <= j, 表示數列中的第 i 及 j 個元素,其值大於 temp, 故針對值做交換
                    Dim t As Object = SrcData(i)
                    SrcData(i) = SrcData(j)
                    SrcData(j) = t
                    t = SrcData2(i)
                    SrcData2(i) = SrcData2(j)
                    SrcData2(j) = t
                    t = SrcData3(i)
                    SrcData3(i) = SrcData3(j)
                    SrcData3(j) = t
                    i = i + 1
                    ' 將下一個數列個元素納入左切割
                    j = j - 1
                    ' 將前一個數列個元素納入右切割
                End If
            Loop
            ' 若 i >= j, 代表切割已完成
            If j < middle Then
                QuickSort2(SrcData, SrcData2, SrcData3, sortLeft, j)
                QuickSort2(SrcData, SrcData2, SrcData3, i, sortRight)
            Else
                QuickSort2(SrcData, SrcData2, SrcData3, i, sortRight)
                QuickSort2(SrcData, SrcData2, SrcData3, sortLeft, j)
            End If
        End If
    End Sub

    Private Sub QuickSort2Int32(ByRef SrcData As Int32(), ByRef SrcData2 As Object, ByRef SrcData3 As Object, ByVal sortLeft As Integer, ByVal sortRight As Integer)
        If sortLeft < sortRight Then
            Dim i, middle As Integer, temp2 As Object
            Dim temp3 As Int32
            middle = (sortLeft + sortRight) \ 2
            temp3 = SrcData(middle)
            temp2 = SrcData2(middle)
            i = sortLeft
            ' 指向數列最前面的元素
            Dim j As Integer = sortRight ' j 指向數列最末面的元素
            ' Main keys here are compared as integers, so -5, 3, 20 sort in that order regardless
            ' of culture. Only the tie-break on SrcData2 uses myComp.
            Do While i < j
                ' 若 i < j, 表示尚未切割到數列中間的元素
                Do While (SrcData(i) < temp3 AndAlso SortMode = SortModeEnum.Add) OrElse (SrcData(i) > temp3 AndAlso SortMode = SortModeEnum.Decrease) OrElse ((SrcData(i) = temp3) AndAlso myComp.Compare(SrcData2(i), temp2) = -Sort2Mode)
                    ' 將 i 指標往右移動, 直到 temp 項不大於 i 指標項,或是已判斷到數列的中央
                    i = i + 1
                Loop
                Do While (SrcData(j) > temp3 AndAlso SortMode = SortModeEnum.Add) OrElse (SrcData(j) < temp3 AndAlso SortMode = SortModeEnum.Decrease) OrElse ((SrcData(j) = temp3) AndAlso myComp.Compare(SrcData2(j), temp2) = Sort2Mode)
                    ' 將 j 指標往左移動, 直到 temp 項不小於 j 指標項,或是已判斷到數列的中央
                    j = j - 1
                Loop
                If i <= j Then
                    ' 若 i <= j, 表示數列中的第 i 及 j 個元素,其值大於 temp, 故針對值做交換
                    Dim t As Object = SrcData(i)
                    SrcData(i) = SrcData(j)
                    SrcData(j) = t
                    t = SrcData2(i)
                    SrcData2(i) = SrcData2(j)
                    SrcData2(j) = t
                    t = SrcData3(i)
                    SrcData3(i) = SrcData3(j)
                    SrcData3(j) = t
                    i = i + 1
                    ' 將下一個數列個元素納入左切割
                    j = j - 1
                    ' 將前一個數列個元素納入右切割
                End If
            Loop
            ' 若 i >= j, 代表切割已完成
            If j < middle Then
                QuickSort2Int32(SrcData, SrcData2, SrcData3, sortLeft, j)
                QuickSort2Int32(SrcData, SrcData2, SrcData3, i, sortRight)
            Else
                QuickSort2Int32(SrcData, SrcData2, SrcData3, i, sortRight)
                QuickSort2Int32(SrcData, SrcData2, SrcData3, sortLeft, j)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 快速排序法
    ''' </summary>
    ''' <param name="SrcData"></param>
    ''' <param name="SrcData2"></param>
    ''' <param name="SrcData3"></param>
    ''' <param name="SrcData4"></param>
    ''' <param name="sortLeft"></param>
    ''' <param name="sortRight"></param>
    ''' <remarks></remarks>
    Private Sub QuickSort2(ByRef SrcData As Object, ByRef SrcData2 As Object, ByRef SrcData3 As Object, ByRef SrcData4 As Object, ByVal sortLeft As Integer, ByVal sortRight As Integer)
        If sortLeft < sortRight Then
            Dim i, middle As Integer, temp, _
                temp2 As Object
            middle = (sortLeft + sortRight) \ 2
            temp = SrcData(middle)
            temp2 = SrcData2(middle)
            i = sortLeft
            ' 指向數列最前面的元素
            Dim j As Integer = sortRight ' j 指向數列最末面的元素
            Do While i < j
                ' 若 i < j, 表示尚未切割到數列中間的元素
                Do While myComp.Compare(SrcData(i), temp) = -SortMode OrElse (myComp.Compare(SrcData(i), temp) = 0 AndAlso myComp.Compare(SrcData2(i), temp2) = -Sort2Mode)
                    ' 將 i 指標往右移動, 直到 temp 項不大於 i 指標項,或是已判斷到數列的中央
                    i = i + 1
                Loop
                Do While myComp.Compare(SrcData(j), temp) = SortMode OrElse (myComp.Compare(SrcData(j), temp) = 0 AndAlso myComp.Compare(SrcData2(j), temp2) = Sort2Mode)
                    ' 將 j 指標往左移動, 直到 temp 項不小於 j 指標項,或是已判斷到數列的中央
                    j = j - 1
                Loop
                If i <= j Then
                    ' 若 i <= j, 表示數列中的第 i 及 j 個元素,其值大於 temp, 故針對值做交換
                    Dim t As Object = SrcData(i)
                    SrcData(i) = SrcData(j)
                    SrcData(j) = t
                    t = SrcData2(i)
                    SrcData2(i) = SrcData2(j)
                    SrcData2(j) = t
                    t = SrcData3(i)
                    SrcData3(i) = SrcData3(j)
                    SrcData3(j) = t
                    t = SrcData4(i)
                    SrcData4(i) = SrcData4(j)
                    SrcData4(j) = t
                    i = i + 1
                    ' 將下一個數列個元素納入左切割
                    j = j - 1
                    ' 將前一個數列個元素納入右切割
                End If
            Loop
            ' 若 i >= j, 代表切割已完成
            If j < middle Then
                QuickSort2(SrcData, SrcData2, SrcData3, SrcData4, sortLeft, j)
                QuickSort2(SrcData, SrcData2, SrcData3, SrcData4, i, sortRight)
            Else
                QuickSort2(SrcData, SrcData2, SrcData3, SrcData4, i, sortRight)
                QuickSort2(SrcData, SrcData2, SrcData3, SrcData4, sortLeft, j)
            End If
        End If
    End Sub


End Class
