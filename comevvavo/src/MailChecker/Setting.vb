Imports System
Imports System.Runtime.Serialization

Namespace MailChecker
    ''' <summary>
    ''' Settings are persisted through ISerializable rather than by default field serialization, so
    ''' the saved key names below define the stored format, not the field names.
    ''' </summary>
    <Serializable> _
    Public Class Setting
        Implements ISerializable

#Region "シリアライザキー"
        ''' <summary>
        ''' Key strings written by GetObjectData and read back by the deserializing constructor;
        ''' renaming one makes previously saved settings lose that value, or fail to load for the
        ''' required keys.
        ''' </summary>
        Private Const cAccounts As String = "Accounts"
        Private Const cInterval As String = "Interval"
        Private Const cTopMost As String = "TopMost"
        Private Const cShowSecond As String = "ShowSecond"
        Private Const cTimeOut As String = "TimeOut"
        Private Const cAtOnce As String = "AtOnce"
        Private Const cLogOutput As String = "LogOutput"
        Private Const cErrorOff As String = "ErrorOff"
        Private Const cFilterSet As String = "FilterSet"
        Private Const cPause As String = "Pause"
        ''' <summary>
        ''' The stored key is "DblClick", not the constant's name; keep the string unchanged so
        ''' saved data still round-trips.
        ''' </summary>
        Private Const cDblClickTask As String = "DblClick"
        Private Const cMailerPath As String = "MailerPath"
        Private Const cMailerOption As String = "MailerOption"
        Private Const cListUse As String = "ListUse"
        Private Const cErrorIconOff As String = "ErrorIconOff"
        Private Const cCommunicateIconOff As String = "CommunicateIconOff"
        Private Const cDisableFade As String = "DisableFade"

#End Region

#Region "定数"

        ''' <summary>
        ''' An instance field, not a Const; the parameterless constructor uses its value as the key
        ''' of the one account it seeds.
        ''' </summary>
        Public cDefaultAccount As String = "Default"

#End Region

#Region "列挙型"
        ''' <summary>
        ''' Chooses what a double-click does; both constructors fall back to CheckMail.
        ''' </summary>
        Public Enum eDoubleClickTask
            RunPG
            CheckMail
            ClearNewNotify
        End Enum

#End Region

#Region "メンバ変数"
        ''' <summary>
        ''' Maps account keys to AccountSetting objects; a fresh Setting holds exactly one entry
        ''' under cDefaultAccount, while a deserialized one holds whatever table was saved.
        ''' </summary>
        Private mAccounts As Hashtable
        ''' <summary>
        ''' Not Nothing after either constructor, because deserialization replaces a missing or null
        ''' filter with an empty MailFilter.
        ''' </summary>
        Private mFilterSet As MailFilter
        ''' <summary>
        ''' Public fields start at Interval 5, ShowSecond 5 and TimeOut 20 in the parameterless
        ''' constructor; AtOnce has no property and is left False there.
        ''' </summary>
        Public Interval As Integer
        Public TopMost As Boolean
        Public ShowSecond As Integer
        Public AtOnce As Boolean
        Public TimeOut As Integer
        Public LogOutput As Boolean
        Private mPause As Boolean
        Private mDblClickTask As eDoubleClickTask
        Private mMailerPath As String
        Private mMailerOption As String
        Private mListUse As Boolean
        Private mErrorOff As Boolean
        Private mErrorIconOff As Boolean
        Private mCommunicateIconOff As Boolean
        Private mDisableFade As Boolean
#End Region

#Region "プロパティ"

        Public Property ErrorOff() As Boolean
            Get
                Return Me.mErrorOff
            End Get
            Set(ByVal Value As Boolean)
                Me.mErrorOff = Value
            End Set
        End Property

        Public Property ErrorIconOff() As Boolean
            Get
                Return Me.mErrorIconOff
            End Get
            Set(ByVal Value As Boolean)
                Me.mErrorIconOff = Value
            End Set
        End Property

        Public Property CommunicateIconOff() As Boolean
            Get
                Return Me.mCommunicateIconOff
            End Get
            Set(ByVal Value As Boolean)
                Me.mCommunicateIconOff = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the live table, so callers that add or remove accounts change this Setting
        ''' directly; the setter stores any table given, including Nothing.
        ''' </summary>
        Public Property Account() As Hashtable
            Get
                Return Me.mAccounts
            End Get
            Set(ByVal Value As Hashtable)
                Me.mAccounts = Value
            End Set
        End Property


        ''' <summary>
        ''' The setter stores any value, Nothing included; only the deserializing constructor
        ''' substitutes an empty MailFilter.
        ''' </summary>
        Public Property Filter() As MailFilter
            Get
                Return Me.mFilterSet
            End Get
            Set(ByVal Value As MailFilter)
                Me.mFilterSet = Value
            End Set
        End Property

        Public Property Pause() As Boolean
            Get
                Return Me.mPause
            End Get
            Set(ByVal Value As Boolean)
                Me.mPause = Value
            End Set
        End Property

        Public Property DblClickTask() As eDoubleClickTask
            Get
                Return Me.mDblClickTask
            End Get
            Set(ByVal value As eDoubleClickTask)
                Me.mDblClickTask = value
            End Set
        End Property

        Public Property MailerPath() As String
            Get
                Return Me.mMailerPath
            End Get
            Set(ByVal Value As String)
                Me.mMailerPath = Value
            End Set
        End Property

        Public Property MailerOption() As String
            Get
                Return Me.mMailerOption
            End Get
            Set(ByVal Value As String)
                Me.mMailerOption = Value
            End Set
        End Property

        Public Property ListUse() As Boolean
            Get
                Return Me.mListUse
            End Get
            Set(ByVal Value As Boolean)
                Me.mListUse = Value
            End Set
        End Property


        Public Property DisableFade() As Boolean
            Get
                Return Me.mDisableFade
            End Get
            Set(ByVal Value As Boolean)
                Me.mDisableFade = Value
            End Set
        End Property

#End Region

#Region "コンストラクタ"


        ''' <summary>
        ''' Defaults here must stay in step with the fallbacks in the deserializing constructor, so
        ''' a setting missing from saved data reads back as it would on a fresh instance.
        ''' </summary>
        Public Sub New()
            Me.mAccounts = New Hashtable()
            Me.mFilterSet = New MailFilter()
            ' Seeds the table so at least one account exists when no saved settings are loaded.
            Me.mAccounts.Add(Me.cDefaultAccount, New AccountSetting())
            Me.Interval = 5
            Me.TopMost = True
            Me.ShowSecond = 5
            Me.TimeOut = 20
            Me.LogOutput = False
            Me.mErrorOff = False
            Me.mErrorIconOff = False
            Me.mCommunicateIconOff = False
            Me.mDisableFade = False
            Me.mPause = False
            Me.mDblClickTask = eDoubleClickTask.CheckMail
            Me.mMailerPath = ""
            Me.mMailerOption = ""
            Me.mListUse = True
        End Sub

        ''' <summary>
        ''' Called by the formatter; Accounts, Interval, TopMost, ShowSecond and TimeOut are read
        ''' without a fallback, so data lacking any of them throws and the whole load fails.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.mAccounts = CType(info.GetValue(cAccounts, GetType(Hashtable)), Hashtable)
            Me.Interval = info.GetInt32(cInterval)
            Me.TopMost = info.GetBoolean(cTopMost)
            Me.ShowSecond = info.GetInt32(cShowSecond)
            Me.TimeOut = info.GetInt32(cTimeOut)
            ' Each later key is optional: a missing entry raises SerializationException and the
            ' field takes its default, which lets data saved before the key existed still load.
            Try
                Me.AtOnce = info.GetBoolean(cAtOnce)
            Catch ex As SerializationException
                Me.AtOnce = False
            End Try
            Try
                Me.LogOutput = info.GetBoolean(cLogOutput)
            Catch ex As SerializationException
                Me.LogOutput = False
            End Try
            Try
                Me.mErrorOff = info.GetBoolean(cErrorOff)
            Catch ex As SerializationException
                Me.mErrorOff = False
            End Try
            ' This catch, like those for CommunicateIconOff, ListUse and DisableFade, takes any
            ' exception, so a stored value that cannot convert also falls back instead of failing
            ' the load.
            Try
                Me.mErrorIconOff = info.GetBoolean(cErrorIconOff)
            Catch ex As Exception
                Me.mErrorIconOff = False
            End Try
            Try
                Me.mCommunicateIconOff = info.GetBoolean(cCommunicateIconOff)
            Catch ex As Exception
                Me.mCommunicateIconOff = False
            End Try
            Try
                Me.mFilterSet = CType(info.GetValue(cFilterSet, GetType(MailFilter)), MailFilter)
            Catch ex As SerializationException
                Me.mFilterSet = New MailFilter()
            End Try
            ' GetValue returns Nothing when a null filter was stored, so this check keeps Filter
            ' non-null for callers.
            If Me.mFilterSet Is Nothing Then Me.mFilterSet = New MailFilter()
            Try
                Me.mPause = info.GetBoolean(cPause)
            Catch ex As SerializationException
                Me.mPause = False
            End Try
            Try
                ' Read with the enum type that GetObjectData recorded; an absent key restores
                ' CheckMail.
                Me.mDblClickTask = CType(info.GetValue(cDblClickTask, GetType(eDoubleClickTask)), eDoubleClickTask)
            Catch ex As SerializationException
                Me.mDblClickTask = eDoubleClickTask.CheckMail
            End Try
            Try
                Me.mMailerPath = info.GetString(cMailerPath)
            Catch ex As SerializationException
                Me.mMailerPath = ""
            End Try
            Try
                Me.mMailerOption = info.GetString(cMailerOption)
            Catch ex As SerializationException
                Me.mMailerOption = ""
            End Try
            ' Falls back to True, matching the parameterless constructor, not to False like the
            ' other flags.
            Try
                Me.mListUse = info.GetBoolean(cListUse)
            Catch ex As Exception
                Me.mListUse = True
            End Try
            Try
                Me.mDisableFade = info.GetBoolean(cDisableFade)
            Catch ex As Exception
                Me.mDisableFade = False
            End Try
        End Sub

#End Region

#Region "メソッド"
        ''' <summary>
        ''' Writes every key the deserializing constructor reads; a new setting needs an entry here
        ''' plus a guarded read with a default there so older saved data keeps loading.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' The account table and the filter are stored as object graphs, so AccountSetting and
            ' MailFilter must themselves be serializable.
            info.AddValue(cAccounts, Me.mAccounts)
            info.AddValue(cFilterSet, Me.mFilterSet)
            info.AddValue(cInterval, Me.Interval)
            info.AddValue(cTopMost, Me.TopMost)
            info.AddValue(cShowSecond, Me.ShowSecond)
            info.AddValue(cTimeOut, Me.TimeOut)
            info.AddValue(cAtOnce, Me.AtOnce)
            info.AddValue(cLogOutput, Me.LogOutput)
            info.AddValue(cErrorOff, Me.mErrorOff)
            info.AddValue(cErrorIconOff, Me.mErrorIconOff)
            info.AddValue(cCommunicateIconOff, Me.mCommunicateIconOff)
            info.AddValue(cPause, Me.mPause)
            ' Passing the enum type records the value as eDoubleClickTask, matching the typed
            ' GetValue call that reads it back.
            info.AddValue(cDblClickTask, Me.mDblClickTask, GetType(eDoubleClickTask))
            info.AddValue(cMailerPath, Me.mMailerPath)
            info.AddValue(cMailerOption, Me.mMailerOption)
            info.AddValue(cListUse, Me.mListUse)
            info.AddValue(cDisableFade, Me.mDisableFade)
        End Sub

#End Region

    End Class

End Namespace
