' Lists the sort types of TypeEnum by upper-case name and by value. It keeps two string comparers
' set to the CompareInfo that JkDataView.ClassSortType.GetCompareInfo returns for the chosen type.
' Type sets the type directly, while TypeStr sets it from a name without regard to case.
' ClassMySortStr sorts in ascending order and ClassMySortReverserStr in descending order.
' ClassMySortReverser sorts in descending, case-insensitive order regardless of the type.
Imports System.Globalization
Public Class ClassSortType

#Region "NameValue"
    Public Enum TypeEnum
#Disable Warning BC42357 ' 未啟用 XML 註解的驗證，因此不會檢查 XML 註解。若要啟用驗證，請在專案屬性中啟用 'XML 註解檔案'，或使用指令行參數 '/doc'。
        ''' <summary>
        ''' 台灣注音
        ''' </summary>
        ''' <remarks></remarks>
        TW_Phonetic = 197636
        ''' <summary>
        ''' 台灣筆劃
        ''' </summary>
        ''' <remarks></remarks>
        TW_Stroke = 1028
        ''' <summary>
        ''' 中國拼音
        ''' </summary>
        ''' <remarks></remarks>
        CN_Phonetic = 2052
        ''' <summary>
        ''' 中國筆劃
        ''' </summary>
        ''' <remarks></remarks>
        CN_Stroke = 133124
        ''' <summary>
        ''' 日文(漢字)筆劃
        ''' </summary>
        ''' <remarks></remarks>
        JP_Stroke = 1041
#Enable Warning BC42357 ' 未啟用 XML 註解的驗證，因此不會檢查 XML 註解。若要啟用驗證，請在專案屬性中啟用 'XML 註解檔案'，或使用指令行參數 '/doc'。
    End Enum
#End Region

    Private _TypeNames() As String
    Private _TypeValues() As Integer

    Public ReadOnly Property TypeNames() As String()
        Get
            Return _TypeNames
        End Get
    End Property
    Public ReadOnly Property TypeValues() As Integer()
        Get
            Return _TypeValues
        End Get
    End Property

    Public StrReverserIComparer As New ClassMySortReverserStr
    Public StrIComparer As New ClassMySortStr
    Public ReverserIComparer As New ClassMySortReverser


    Public Sub New()
        Dim i As Integer
        Dim tmpArr As Array = [System].[Enum].GetValues(GetType(TypeEnum))

        ReDim _TypeNames(tmpArr.Length - 1)
        ReDim _TypeValues(tmpArr.Length - 1)

        For i = 0 To tmpArr.Length - 1
            _TypeNames(i) = tmpArr(i).ToString.ToUpper
            _TypeValues(i) = tmpArr(i)
        Next

        ' Sorting the names with the values as the item array keeps both arrays parallel, so a
        ' name index found by Array.IndexOf also indexes its value.
        Array.Sort(_TypeNames, _TypeValues)
    End Sub


    Public Property Type() As TypeEnum
        Set(ByVal Value As TypeEnum)
            _Type = Value
            StrIComparer.myComp = JkDataView.ClassSortType.GetCompareInfo(_Type)
            StrReverserIComparer.myComp = JkDataView.ClassSortType.GetCompareInfo(_Type)
        End Set
        Get
            Return _Type
        End Get
    End Property
    ''' <summary>
    ''' Until Type or TypeStr is assigned, _Type reads TW_Stroke while both comparers still use the
    ''' TW_Phonetic CompareInfo from their field initialisers.
    ''' </summary>
    Private _Type As TypeEnum = TypeEnum.TW_Stroke
    Public Property TypeStr() As String
        Set(ByVal Value As String)
            Dim ndx As Integer

            ' The input is trimmed and upper-cased to match the stored names. An unknown name
            ' leaves the type and the comparers unchanged.
            ndx = Array.IndexOf(_TypeNames, Value.Trim.ToUpper)
            If ndx >= 0 Then
                _Type = _TypeValues(ndx)

                StrIComparer.myComp = JkDataView.ClassSortType.GetCompareInfo(_Type)
                StrReverserIComparer.myComp = JkDataView.ClassSortType.GetCompareInfo(_Type)
            End If
        End Set
        Get
            Dim ndx As Integer
            Dim tmp As String = ""

            ndx = Array.IndexOf(_TypeValues, _Type)
            ' When _Type is not found among the values, the getter returns an empty string.
            If ndx < 0 Then
                tmp = ""
            Else
                tmp = _TypeNames(ndx)
            End If

            Return tmp

        End Get
    End Property
End Class

Public Class ClassMySortReverser
    Implements System.Collections.IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' The arguments are swapped to give descending order, and a new comparer is created on
        ' every call.
        Return New CaseInsensitiveComparer().Compare(y, x)
    End Function
End Class
Public Class ClassMySortReverserStr
    Implements System.Collections.IComparer

    Public myComp As CompareInfo = JkDataView.ClassSortType.GetCompareInfo(ClassSortType.TypeEnum.TW_Phonetic)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Swapping x and y turns the CompareInfo order into descending order.
        Return myComp.Compare(y, x)
    End Function
End Class
Public Class ClassMySortStr
    Implements System.Collections.IComparer

    Public myComp As CompareInfo = JkDataView.ClassSortType.GetCompareInfo(ClassSortType.TypeEnum.TW_Phonetic)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Ascending counterpart of ClassMySortReverserStr, using the same CompareInfo that the
        ' Type and TypeStr setters assign.
        Return myComp.Compare(x, y)
    End Function
End Class
