Imports System.Runtime.Serialization

Namespace MailChecker
    ''' <summary>
    ''' One mail account. The password is not written to setting.bin when NoSavePassword is set;
    ''' frmConfirmPassword asks for it at start instead.
    ''' </summary>
    <Serializable()> _
    Public Class AccountSetting
        Implements ISerializable

#Region "シリアライザキー"
        ''' <summary>
        ''' Each field is stored in setting.bin under one of these keys, and the deserialising
        ''' constructor reads it back by the same key, so a renamed key no longer matches files
        ''' written before.
        ''' </summary>
        Private Const cTitle As String = "Title"
        Private Const cServer As String = "Server"
        Private Const cPort As String = "Port"
        Private Const cUser As String = "User"
        Private Const cPassword As String = "Password"
        Private Const cNoSavePassword As String = "NoSavePassword"
        Private Const cProtocol As String = "Protocol"
        Private Const cHideUidList As String = "HideUidList"
#End Region

        ''' <summary>
        ''' Pop3 is 0 and Imap 1 by declaration order.
        ''' </summary>
        Public Enum ProtocolName
            Pop3
            Imap
        End Enum

        Public Title As String = "Default"
        Public Server As String = ""
        ''' <summary>
        ''' 110 is the standard POP3 port, matching the Pop3 default of Protocol.
        ''' </summary>
        Public Port As Integer = 110
        Public User As String = ""
        Public Password As String = ""
        Public NoSavePassword As Boolean = False
        Public Protocol As ProtocolName = ProtocolName.Pop3
        ''' <summary>UIDs of the mails that "clear notification" hid.</summary>
        Public HideUidList As New ArrayList()
        ''' <summary>UIDs of the mails that the last check counted as new.</summary>
        Private mLastUidList As New ArrayList()

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Run by the formatter when setting.bin is read. Field initialisers still run here, so
        ''' mLastUidList, which is never stored, starts as an empty list after loading.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.Title = info.GetString(cTitle)
            Me.Server = info.GetString(cServer)
            Me.Port = info.GetInt32(cPort)
            Me.User = info.GetString(cUser)
            ' Holds "" when the account was saved with NoSavePassword set.
            Me.Password = info.GetString(cPassword)
            Me.NoSavePassword = info.GetBoolean(cNoSavePassword)
            ' Read with the same enum type that GetObjectData passed to AddValue.
            Me.Protocol = CType(info.GetValue(cProtocol, GetType(ProtocolName)), ProtocolName)
            Me.HideUidList = CType(info.GetValue(cHideUidList, GetType(ArrayList)), ArrayList)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue(cTitle, Me.Title)
            info.AddValue(cServer, Me.Server)
            info.AddValue(cPort, Me.Port)
            info.AddValue(cUser, Me.User)
            ' Only the stored copy is blanked; Me.Password in memory is left as it is, so the
            ' running program keeps using it.
            If Me.NoSavePassword Then
                info.AddValue(cPassword, "")
            Else
                info.AddValue(cPassword, Me.Password)
            End If
            info.AddValue(cNoSavePassword, Me.NoSavePassword)
            info.AddValue(cProtocol, Me.Protocol, GetType(ProtocolName))
            ' mLastUidList is not written, so the UIDs counted by the last check last only while
            ' the program runs.
            info.AddValue(cHideUidList, Me.HideUidList)
        End Sub

        Public Function IsHideUid(ByVal uid As String) As Boolean
            ' Contains compares with String.Equals, so a UID matches only as the exact same
            ' string, case included.
            Return Me.HideUidList.Contains(uid)
        End Function

        Public Sub AddLastUid(ByVal uid As String)
            ' Duplicates are allowed here; EntryHideUid skips UIDs that are already hidden.
            mLastUidList.Add(uid)
        End Sub

        Public Sub ClearLastUid()
            mLastUidList.Clear()
        End Sub

        ''' <summary>
        ''' Hides the mails that the last check counted as new from later checks.
        ''' </summary>
        Public Sub EntryHideUid()
            ' HideUidList {"5"} with last UIDs {"5","7"} gives {"5","7"}. mLastUidList is left as
            ' it is, so a second call adds nothing.
            For Each uid As String In mLastUidList
                If Not Me.HideUidList.Contains(uid) Then Me.HideUidList.Add(uid)
            Next uid
        End Sub

        ''' <summary>
        ''' A copy whose edits, lists included, don't reach this one.
        ''' </summary>
        Public Function Clone() As AccountSetting
            ' MemberwiseClone copies the strings, numbers and enum, but would leave both lists
            ' shared with this object, so each list is replaced with a new ArrayList holding the
            ' same UIDs.
            Dim copy As AccountSetting = CType(Me.MemberwiseClone(), AccountSetting)
            copy.HideUidList = New ArrayList(Me.HideUidList)
            copy.mLastUidList = New ArrayList(mLastUidList)
            Return copy
        End Function

    End Class
End Namespace
