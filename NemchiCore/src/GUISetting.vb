Imports System.Drawing
Imports System.Runtime.Serialization
''' <summary>表示する項目を保持する</summary>
<Serializable()>Public Class HeaderInfo
    ''' <summary>
    ''' Names and widths are matched by index; the constructor fills exactly three names, while the
    ''' width list stays empty until ColumnWidthes is assigned.
    ''' </summary>
    Private mColumnNames As ArrayList = New ArrayList
    Private mColumnWidthes As ArrayList = New ArrayList

Private Const ColAccount As String = "アカウント"
Private Const ColFrom As String = "差出人"
Private Const ColTitle As String = "件名"

    Public ReadOnly Property ColumnNames() As ArrayList
        Get
            Return mColumnNames
        End Get
    End Property
    Public Property ColumnWidthes() As ArrayList
        Get
            Return mColumnWidthes
        End Get
        Set(ByVal Value As ArrayList)
            If Value Is Nothing Then
                Throw New ArgumentException("列幅の指定がNothingです。正しいオブジェクトを設定してください")
            End If
            ' Rejects a list whose length differs from the name count, so once set, widths pair
            ' one-to-one with names. For example, two widths for the three fixed columns throws.
            If Value.Count <> mColumnNames.Count Then
                Throw New ArgumentException("指定された列幅の数と実際の列幅の数が一致しません(" + _
                    "与えられた列数=" + Value.Count.ToString + _
                    " 必要な列数=" + mColumnNames.Count.ToString + _
                    ")")
            End If
            mColumnWidthes = Value
        End Set
    End Property

''' <summary>
''' Adds the three column labels in display order: account, sender, subject.
''' </summary>
Public Sub New()
With mColumnNames
.Add(ColAccount)
.Add(ColFrom)
.Add(ColTitle)
End With
End Sub
End Class

''' <summary>GUIの状態を設定するためのクラス</summary>
<Serializable()> Public Class GUISetting
    Implements ISerializable

''' <summary>
''' Both constructors default the list to 520 by 80 at the origin when no other value is available.
''' </summary>
Private mListSize As Size
Private mListPos As Point
    Private mListColumn As HeaderInfo

    Private Const cListColInfo As String = "ListColInfo"
Private Const cListSize As String = "ListSize"
Private Const cListPos As String = "ListPos"

    Public Property ListColumn() As HeaderInfo
        Get
            Return mListColumn
        End Get
        Set(ByVal Value As HeaderInfo)
            mListColumn = Value
        End Set
    End Property

    Public Property ListSize() As Size
Get
Return mListSize
End Get
Set(ByVal Value As Size)
mListSize = Value
End Set
End Property
Public Property ListPos() As Point
Get
Return mListPos
End Get
Set(ByVal Value As Point)
mListPos = Value
End Set
End Property

    ''' <summary>
    ''' CreateHeaderInfo replaces the HeaderInfo created on the line before with one that also
    ''' carries default widths.
    ''' </summary>
    Public Sub New()
        mListSize = New Size(520, 80)
        mListPos = New Point(0, 0)
        mListColumn = New HeaderInfo
        CreateHeaderInfo()
    End Sub

    ''' <summary>
    ''' Each value is read in its own Try block. A missing or unreadable entry, such as data saved
    ''' without a ListPos key, falls back to its default instead of failing the whole load.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            mListColumn = CType(info.GetValue(cListColInfo, GetType(HeaderInfo)), HeaderInfo)
        Catch e As SerializationException
            CreateHeaderInfo()
        End Try
        Try
            mListPos = CType(info.GetValue(cListPos, GetType(Point)), Point)
        Catch e As SerializationException
            mListPos = New Point(0, 0)
        End Try
        Try
            Me.ListSize = CType(info.GetValue(cListSize, GetType(Size)), Size)
        Catch e As SerializationException
            mListSize = New Size(520, 80)
        End Try
    End Sub

    ''' <summary>
    ''' The keys written here must match the ones the deserializing constructor reads, and the
    ''' HeaderInfo is stored as a nested serializable object.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue(cListSize, mListSize)
        info.AddValue(cListPos, mListPos)
        info.AddValue(cListColInfo, Me.mListColumn)
    End Sub

    ''' <summary>
    ''' Widths 50, 100 and 200 line up with account, sender and subject by index. Adding a column
    ''' name to HeaderInfo without adding a width here makes the count check throw.
    ''' </summary>
    Private Sub CreateHeaderInfo()
        mListColumn = New HeaderInfo

        Dim widthes As ArrayList = New ArrayList
        With widthes
            .Add(50)
            .Add(100)
            .Add(200)
        End With
        mListColumn.ColumnWidthes = widthes
    End Sub
End Class
