' Handles each request a connected messenger client sends, and the server's startup and shutdown
' chores. Every handler reads characters 3 and 4 of ProcessBuffer as the transaction code and
' passes the rest to one of Crypt1 to Crypt4, then splits the decrypted text on Chr(2) or Chr(3).
' Most handlers open a fresh Class_Database, query the member, group, friend, link, memo and
' dialog tables, then close and disconnect it in Finally before answering with the code, a result
' digit and an encrypted body. UserClassList is keyed by lower-cased login ID and locked around
' every use here. Login fills it, logout empties it, and the relay and broadcast handlers walk it
' to reach other online users. Memo attachment transfers keep Class_Memo objects in MemoClassList
' between the info request that opens them and the data requests that follow. The Manager methods
' keep one Class_Database on the caller's Class_User across requests, so connect, query, row
' stepping and close arrive as separate calls.
Option Explicit On

Imports System.Text

''' <summary>
''' Declares no fields. Each method works only through its ProcessInfoType argument, the caller's
''' Class_User and the shared ServerInfo, UserClassList, MemoClassList and Crypt objects, so nothing
''' carries over between calls except through those objects.
''' </summary>
Public Class Class_Process

    ''' <summary>
    ''' Ensures the storage folder for memo attachments exists. The early Return makes repeated
    ''' calls harmless. The attachment handlers below build every stored file path from this same
    ''' ServerInfo.FileStorageFolder value.
    ''' </summary>
    Public Sub ProcessCreateFolder()

        If My.Computer.FileSystem.DirectoryExists(ServerInfo.FileStorageFolder) Then Return
        My.Computer.FileSystem.CreateDirectory(ServerInfo.FileStorageFolder)

    End Sub

    ''' <summary>
    ''' Marks every member row as logged out by setting UserState to '0' with no Where clause, so no
    ''' member is left shown as online. Only the database changes: UserClassList and the Class_User
    ''' objects in it are not touched.
    ''' </summary>
    Public Sub ProcessAllLogout()

        Dim MessengerDatabase As New Class_Database
        Dim TempQuery As String

        TempQuery = "Update TB_Member Set UserState = '0'"

        If MessengerDatabase.Connect Then

            MessengerDatabase.Execute(TempQuery)

        End If

        ' Disconnect is called on both paths, including when Connect returned False, so the object
        ' is handled the same way whatever the outcome.
        MessengerDatabase.Disconnect()
        MessengerDatabase = Nothing

    End Sub

    ''' <summary>
    ''' Replies with the caller's count of unread received memos, meaning rows in TB_GetMemoBox
    ''' addressed to the caller's UserID with ReadFlag '0'. The codes are 1 with the count, 9 with
    ''' empty data when Connect fails, and 2 with empty data when the query throws.
    ''' </summary>
    Public Sub ProcessRefreshCheck(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        ' Characters 3 and 4 of the buffer are the transaction code that the reply echoes.
        ' Everything from character 5 on is the encrypted payload. No handler in this class reads
        ' the first two characters. For a buffer whose third and fourth characters are "AB", the
        ' code is "AB".
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        ' The decrypted payload plays no part in the query. TransData is reused only to hold the
        ' count that goes back.
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Select Count(MemoID) From TB_GetMemoBox Where DestinationID = '" & TempUserClass.UserID & "' And ReadFlag = '0'"
                ' The number ExecuteCount returns becomes its text form on assignment, so three
                ' unread memos are sent as "3".
                TransData = MessengerDatabase.ExecuteCount(TempQuery)
            Else
                TransData = ""
                ResultValue = 9
            End If
        Catch
            ResultValue = 2
            TransData = ""
        Finally
            ' Finally both releases the database object and sends the reply. The client therefore
            ' gets an answer whether the query succeeded, Connect failed or an exception occurred.
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            ' Reply layout shared by most handlers: transaction code, then ResultValue as text,
            ' then the encrypted data. With code AB and three unread memos, the plain prefix is
            ' "AB1" followed by the encryption of "3".
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Stores the whole decrypted payload as the caller's PhotoImage and replies with only the
    ''' transaction code and a result digit. The codes are 1 when no exception occurred, 9 when
    ''' Connect fails and 2 when the update throws. The Boolean from Execute is not consulted, so a
    ''' statement that reports failure without throwing still answers 1.
    ''' </summary>
    Public Sub ProcessProfileImage(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                ' SqlText doubles single quotes in the client value so it stays inside the quoted
                ' literal. The caller's UserID is the ID that login stored, not text taken from
                ' this request.
                TempQuery = "Update TB_Member Set PhotoImage = '" & SqlText(TransData) & "' Where LoginID = '" & TempUserClass.UserID & "'"
                MessengerDatabase.Execute(TempQuery)
            Else
                ResultValue = 9
            End If
        Catch
            ResultValue = 2
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            TempUserClass.SendData(TransactionCode & ResultValue.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Changes the caller's password only when the supplied current password matches. The payload
    ''' is old password, Chr(3), new password. The codes are 1 updated, 2 current password wrong, 9
    ''' no connection, and 3 on an exception. A payload without Chr(3) reaches TempData(1) only
    ''' after the old password matched; it then throws and answers 3.
    ''' </summary>
    Public Sub ProcessPasswordChange(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))
        ' Split on Chr(3) turns "a1" Chr(3) "b2" into the two items "a1" and "b2", index 0 being
        ' the current password and index 1 the new one.
        TempData = Split(TransData, Chr(3))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Select Count(LoginID) From TB_Member Where LoginID = '" & TempUserClass.UserID & "' And UserPassword = '" & SqlText(TempData(0)) & "'"
                ' The count query confirms the old password before any write, so a wrong password
                ' leaves the row untouched and answers 2.
                If MessengerDatabase.ExecuteCount(TempQuery) > 0 Then
                    ' The update repeats the old-password condition, so it changes nothing if the
                    ' stored password no longer matches by the time this statement runs.
                    TempQuery = "Update TB_Member Set UserPassword = '" & SqlText(TempData(1)) & "' Where LoginID = '" & TempUserClass.UserID & "' And UserPassword = '" & SqlText(TempData(0)) & "'"
                    ' Close runs before the same Class_Database object is reused for the next
                    ' command. The same step comes before every further query in this class.
                    MessengerDatabase.Close()
                    MessengerDatabase.Execute(TempQuery)
                Else
                    ResultValue = 2
                End If
            Else
                ResultValue = 9
            End If
        Catch
            ResultValue = 3
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            TempUserClass.SendData(TransactionCode & ResultValue.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the caller's personal links (LinkType '1') with the pairs in the payload, then
    ''' replies with the full link list the caller sees. That list holds every LinkType '0' row plus
    ''' every row the caller owns. The payload alternates link text and URL, separated by Chr(3).
    ''' The reply gives LinkType, Link and LinkURL for each row, each field followed by Chr(3). The
    ''' codes are 2 when the final read fails, 9 when Connect fails and 3 on an exception.
    ''' </summary>
    Public Sub ProcessLinkUpdate(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim i As Int32
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))
        TempData = Split(TransData, Chr(3))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                ' Every existing personal link is deleted first, so the insert loop rebuilds the
                ' list from scratch. An empty payload splits into one empty item with UBound 0,
                ' the loop does not run, and the caller is left with no personal links.
                TempQuery = "Delete From TB_MemberLink Where LinkType = '1' And LoginID = '" & TempUserClass.UserID & "'"
                MessengerDatabase.Execute(TempQuery)
                ' Subtracting one from UBound stops the loop before an index whose URL partner
                ' would be missing. "A" Chr(3) "u1" Chr(3) "B" Chr(3) "u2" Chr(3) splits into five
                ' items with UBound 4, so i takes 0 and 2. With a lone trailing "B" and no final
                ' separator, UBound is 2 and only i = 0 is stored.
                For i = 0 To UBound(TempData) - 1 Step 2
                    ' Each insert has its own Try, so a pair that fails is skipped and the
                    ' remaining pairs are still attempted. A failure here never reaches the outer
                    ' Catch.
                    Try
                        MessengerDatabase.Close()
                        With MessengerDatabase
                            .DBCommand.CommandText = "Insert Into TB_MemberLink (LinkType, LoginID, Link, LinkUrl) Values ('1', @LoginID, @Link, @LinkUrl)"
                            ' Each parameter is sized to the length of the value bound to it, so
                            ' the sizes change with every pair.
                            .DBCommand.Parameters.Add("@LoginID", OleDb.OleDbType.VarChar, TempUserClass.UserID.Length)
                            .DBCommand.Parameters.Add("@Link", OleDb.OleDbType.VarChar, TempData(i).Length)
                            .DBCommand.Parameters.Add("@LinkUrl", OleDb.OleDbType.VarChar, TempData(i + 1).Length)
                            .DBCommand.Parameters("@LoginID").Value = TempUserClass.UserID
                            .DBCommand.Parameters("@Link").Value = TempData(i)
                            .DBCommand.Parameters("@LinkUrl").Value = TempData(i + 1)
                            .DBCommand.ExecuteNonQuery()
                        End With
                    Catch
                    Finally
                        ' Clearing in Finally empties the shared DBCommand's parameter list even
                        ' after a failed insert, so the next pair adds its three parameters to an
                        ' empty collection instead of colliding with the old names.
                        MessengerDatabase.DBCommand.Parameters.Clear()
                    End Try
                Next
                ' ProcessLogin runs the same link query, but there each field is followed by
                ' Chr(2) instead of the Chr(3) used here.
                TempQuery = "Select LinkType, Link, LinkURL From TB_MemberLink Where (LinkType = '0') or (LoginID = '" & TempUserClass.UserID & "')"
                MessengerDatabase.Close()
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    Dim TempDataStringBuilder As New StringBuilder
                    While MessengerDatabase.ReadNext
                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                        TempDataStringBuilder.Append(Chr(3))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(1))
                        TempDataStringBuilder.Append(Chr(3))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                        TempDataStringBuilder.Append(Chr(3))
                    End While
                    TransData = TempDataStringBuilder.ToString
                Else
                    ' A failed read of the refreshed list answers 2 with no data, even though the
                    ' delete and inserts above may already have changed the table.
                    ResultValue = 2
                    TransData = ""
                End If
            Else
                TransData = ""
                ResultValue = 9
            End If
        Catch
            ResultValue = 3
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Authenticates a client and, on success, registers its connection as the online session for
    ''' that login ID, announces it to the other users and returns everything the client needs in
    ''' one reply. The payload fields, split on Chr(2), are login ID, password, client IP and client
    ''' port. The first character of the data gives the outcome: "0" unknown ID, "2" wrong password,
    ''' "3" account with IsUse "0", or "1" followed by the full data set. The result digit
    ''' separately reports which later step failed.
    ''' </summary>
    Public Sub ProcessLogin(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempQuery As String
        Dim TempUser As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        ' Login and logout are the only handlers in this class that use Crypt1. The reply, the AR
        ' notice to a displaced session and the AE1 notices sent from here are encoded with it as
        ' well.
        TransData = Crypt1.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))


        ResultValue = 1
        ' Field 0 is passed through LCase wherever it is compared or stored, so "ABC" and "abc"
        ' reach the same member row and the same UserClassList key.
        TempData = Split(TransData, Chr(2))
        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Select Count(LoginID) From TB_Member Where LoginID = '" & SqlText(LCase(TempData(0))) & "'"
                ' A zero count means the login ID does not exist. The data then starts with "0"
                ' and echoes the ID as typed, while ResultValue stays 1.
                If MessengerDatabase.ExecuteCount(TempQuery) = 0 Then
                    TempUserClass.IsLogin = False
                    TransData = "0" & Chr(2) & TempData(0)
                Else
                    ' The reader's columns are, in order: LoginID, UserName, the position name
                    ' from a subquery on TB_CompanyPosition, UserNickName, PhotoImage, UserTel,
                    ' UserHP and IsUse. IsUse is therefore column 7.
                    TempQuery = "Select LoginID, UserName, (Select PositionName From TB_CompanyPosition Where PositionID = TB_Member.PositionID), UserNickName, PhotoImage, UserTel, UserHP, IsUse From TB_Member "
                    TempQuery = TempQuery & _
                        "Where LoginID = '" & SqlText(LCase(TempData(0))) & "' And UserPassword = '" & SqlText(TempData(1)) & "'"
                    MessengerDatabase.Close()
                    If MessengerDatabase.ExecuteRead(TempQuery) Then
                        ' No row means the ID exists but the password did not match. That case
                        ' answers "2" followed by the ID.
                        If MessengerDatabase.ReadNext Then
                            ' An account whose IsUse is "0" is refused with "3" before the session
                            ' map is touched, so no existing session is displaced.
                            If MessengerDatabase.Read(7) = "0" Then
                                TempUserClass.IsLogin = False
                                TransData = "3" & Chr(2) & TempData(0)
                            Else
                                ' Holding the lock across the check, the removal and the add stops
                                ' two logins for the same ID from both finding the key absent.
                                SyncLock UserClassList
                                    If UserClassList.ContainsKey(LCase(TempData(0))) Then
                                        TempUser = UserClassList.Item(LCase(TempData(0)))
                                        ' Clearing the old session's UserID makes ProcessLogout
                                        ' skip that connection later. When the displaced client
                                        ' logs out, it therefore cannot remove the new session's
                                        ' entry or broadcast an offline state for the ID.
                                        TempUser.UserID = ""
                                        TempUser.IsLogin = False
                                        UserClassList.Remove(LCase(TempData(0)))
                                        ' The displaced connection is told with an AR message
                                        ' carrying the login ID. ResultValue is still 1 at this
                                        ' point, so the header is "AR1".
                                        TempUser.SendData("AR" & ResultValue.ToString & Crypt1.EncryptData(LCase(TempData(0))))
                                    End If
                                    ' The key is freed above before Add, so a second login for the
                                    ' same ID replaces the first instead of existing alongside it.
                                    UserClassList.Add(LCase(TempData(0)), TempUserClass)
                                End SyncLock
                                ' UserIP and UserPort come from the client's own payload. CInt
                                ' throws for a non-numeric port, which lands in the outer Catch
                                ' and answers 0. By then the connection is already in
                                ' UserClassList under the new ID.
                                With TempUserClass
                                    .UserID = LCase(TempData(0))
                                    .IsLogin = True
                                    .UserIP = TempData(2)
                                    .UserPort = CInt(TempData(3))
                                End With

                                Dim TempDataStringBuilder As New StringBuilder
                                ' The first section starts with the result digit "1". It continues
                                ' with the lower-cased login ID, name, position name, nickname,
                                ' PhotoImage, UserTel, UserHP and the values of
                                ' GetMessengerVersion, GetMessengerURL and ServerInfo.ExtendPort.
                                ' It closes with Chr(3) instead of Chr(2).
                                TempDataStringBuilder.Append(ResultValue.ToString)
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(LCase(MessengerDatabase.Read(0)))
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(MessengerDatabase.Read(1))
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(MessengerDatabase.Read(3))
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(MessengerDatabase.Read(4))
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(MessengerDatabase.Read(5))
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(MessengerDatabase.Read(6))
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(GetMessengerVersion)
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(GetMessengerURL)
                                TempDataStringBuilder.Append(Chr(2))
                                TempDataStringBuilder.Append(ServerInfo.ExtendPort)
                                TempDataStringBuilder.Append(Chr(3))

                                ' UserIP is stored as ip:port, so host A with port 7000 is saved
                                ' as "A:7000". UserState '1' marks the member online in the rows
                                ' that the member lists below read.
                                TempQuery = "Update TB_Member Set UserState = '1', UserIP = '" & SqlText(TempUserClass.UserIP) & ":" & TempUserClass.UserPort & "' Where LoginID = '" & TempUserClass.UserID & "'"
                                MessengerDatabase.Close()
                                ' Other users are told only when the state update succeeded. A
                                ' failed update sets code 3 and skips the AE1 notices, but the
                                ' session stays registered and the remaining sections are still
                                ' built.
                                If MessengerDatabase.Execute(TempQuery) Then
                                    SyncLock UserClassList
                                        For Each TempUser In UserClassList.Values
                                            ' The notice goes to every logged-in session except
                                            ' the new one and any session whose UserID was cleared
                                            ' when a newer login displaced it.
                                            If (TempUser.IsLogin) And (TempUser.UserID <> TempUserClass.UserID) And (TempUser.UserID.Length > 0) Then
                                                ' AE1 carries ID, state "1", IP and port, the same
                                                ' field order that ProcessChangeMyState uses for its
                                                ' AE notices.
                                                TempUser.SendData("AE1" & Crypt1.EncryptData(TempUserClass.UserID & Chr(2) & "1" & Chr(2) & TempUserClass.UserIP & Chr(2) & TempUserClass.UserPort))
                                            End If
                                        Next
                                    End SyncLock
                                Else
                                    ResultValue = 3
                                End If
                                ' Section two: company groups in GroupOrder order, with GroupID,
                                ' GroupName and ParentGroupID, each field followed by Chr(2).
                                TempQuery = "Select GroupID, GroupName, ParentGroupID From TB_CompanyGroup Order by GroupOrder"
                                MessengerDatabase.Close()
                                If MessengerDatabase.ExecuteRead(TempQuery) Then
                                    While MessengerDatabase.ReadNext()
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(1))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                                        TempDataStringBuilder.Append(Chr(2))
                                    End While
                                Else
                                    ' A failed read sets code 4, but the section's closing Chr(3)
                                    ' is still appended below, so the number of sections stays the
                                    ' same.
                                    ResultValue = 4
                                    TransData = ""
                                End If

                                TempDataStringBuilder.Append(Chr(3))

                                ' Section three: every member joined to their company group and
                                ' position, ordered by position order and then name. LoginID is
                                ' lower-cased to match the keys login puts in UserClassList. The
                                ' ten fields are group ID, ID, name, position, nickname, state,
                                ' UserTel, UserHP, group name and UserIP.
                                TempQuery = "Select M.GroupID, M.LoginID, M.UserName, P.PositionName, M.UserNickName, M.UserState, M.UserTel, M.UserHP, C.GroupName, M.UserIP "
                                TempQuery = TempQuery & "From TB_Member M, TB_CompanyGroup C, TB_CompanyPosition P "
                                TempQuery = TempQuery & "Where M.GroupID = C.GroupID And M.PositionID = P.PositionID "
                                TempQuery = TempQuery & "Order by P.PositionOrder, M.UserName"
                                MessengerDatabase.Close()
                                If MessengerDatabase.ExecuteRead(TempQuery) Then
                                    While MessengerDatabase.ReadNext()
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(LCase(MessengerDatabase.Read(1)))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(3))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(4))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(5))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(6))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(7))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(8))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(9))
                                        TempDataStringBuilder.Append(Chr(2))
                                    End While
                                Else
                                    ResultValue = 5
                                    TransData = ""
                                End If

                                TempDataStringBuilder.Append(Chr(3))


                                ' Section four: the caller's private groups, each given as GroupID
                                ' and GroupName.
                                TempQuery = "Select GroupID, GroupName From TB_PrivateGroup Where LoginID = '" & TempUserClass.UserID & "'"
                                MessengerDatabase.Close()
                                If MessengerDatabase.ExecuteRead(TempQuery) Then
                                    While MessengerDatabase.ReadNext()
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(1))
                                        TempDataStringBuilder.Append(Chr(2))
                                    End While
                                Else
                                    ResultValue = 6
                                    TransData = ""
                                End If

                                TempDataStringBuilder.Append(Chr(3))

                                ' Section five: the caller's private friends, in the same
                                ' ten-field layout as the member rows. Here field 0 is the private
                                ' group ID, and the group name comes from a subquery on the
                                ' friend's company group.
                                TempQuery = "Select P.GroupID, P.FriendID, M.UserName, T.PositionName, M.UserNickName, M.UserState, M.UserTel, M.UserHP, (Select GroupName From TB_CompanyGroup Where GroupID = M.GroupID), M.UserIP "
                                TempQuery = TempQuery & "From TB_PrivateFriend P, TB_Member M, TB_CompanyPosition T "
                                TempQuery = TempQuery & "Where P.LoginID = '" & TempUserClass.UserID & "' And P.FriendID = M.LoginID And M.PositionID = T.PositionID "
                                MessengerDatabase.Close()
                                If MessengerDatabase.ExecuteRead(TempQuery) Then
                                    While MessengerDatabase.ReadNext()
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(LCase(MessengerDatabase.Read(1)))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(3))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(4))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(5))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(6))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(7))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(8))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(9))
                                        TempDataStringBuilder.Append(Chr(2))
                                    End While
                                Else
                                    ResultValue = 7
                                    TransData = ""
                                End If

                                TempDataStringBuilder.Append(Chr(3))

                                ' Section six: shared LinkType '0' links plus every link the
                                ' caller owns, three fields each.
                                TempQuery = "Select LinkType, Link, LinkURL From TB_MemberLink Where (LinkType = '0') or (LoginID = '" & TempUserClass.UserID & "')"
                                MessengerDatabase.Close()
                                If MessengerDatabase.ExecuteRead(TempQuery) Then
                                    While MessengerDatabase.ReadNext
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(1))
                                        TempDataStringBuilder.Append(Chr(2))
                                        TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                                        TempDataStringBuilder.Append(Chr(2))
                                    End While
                                Else
                                    ResultValue = 8
                                    TransData = ""
                                End If

                                TempDataStringBuilder.Append(Chr(3))

                                ' The last section is the unread memo count, with no Chr(3) after
                                ' it. Data ending in Chr(3) followed by "2" means two unread
                                ' memos.
                                TempQuery = "Select Count(MemoID) From TB_GetMemoBox Where DestinationID = '" & TempUserClass.UserID & "' And ReadFlag = '0'"
                                MessengerDatabase.Close()
                                TempDataStringBuilder.Append(MessengerDatabase.ExecuteCount(TempQuery).ToString)

                                ' The data is taken from the builder here. A failure code set by
                                ' one of the section queries is reported only in ResultValue,
                                ' while the data still carries every section that did load.
                                TransData = TempDataStringBuilder.ToString()
                            End If
                        Else
                            ' The ID exists and the reader opened but returned no row, meaning the
                            ' password did not match.
                            TempUserClass.IsLogin = False
                            TransData = "2" & Chr(2) & TempData(0)
                        End If
                    Else
                        ' If ExecuteRead fails for the credential query, the answer is code 2 with
                        ' no data, and the session map is left untouched.
                        ResultValue = 2
                        TransData = ""
                    End If
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If

        Catch
            ' Any exception answers code 0 with empty data. That includes indexing past the end of
            ' a short payload, for example a known ID sent without a password field.
            ResultValue = 0
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            ' The reply is encoded with Crypt1, matching the decryption of the request.
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt1.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Takes the caller's session offline. It marks the member row UserState '0', sends an AE
    ''' notice with the ID and state "0" to the other logged-in users, and removes the session from
    ''' UserClassList. No reply goes to the caller.
    ''' </summary>
    Public Sub ProcessLogout(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Integer
        Dim TempQuery As String
        Dim TempUser As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt1.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            ' An empty UserID belongs to a connection that never logged in or was displaced by a
            ' newer login for the same ID. Such a connection is left alone, so the newer session
            ' survives.
            If TempUserClass.UserID <> "" Then
                If MessengerDatabase.Connect Then
                    TempQuery = "Update TB_Member Set UserState = '0' Where LoginID = '" & TempUserClass.UserID & "'"
                    ' The notice is sent only after the database update succeeded. The session is
                    ' still removed from the map below when Connect or Execute fails.
                    If MessengerDatabase.Execute(TempQuery) Then
                        SyncLock UserClassList
                            For Each TempUser In UserClassList.Values
                                If (TempUser.IsLogin) And (TempUser.UserID <> TempUserClass.UserID) And (TempUser.UserID.Length > 0) Then
                                    ' ResultValue is 1 here, so the notice starts "AE1", the same
                                    ' header login uses for its online notice.
                                    TempUser.SendData("AE" & ResultValue.ToString & Crypt1.EncryptData(TempUserClass.UserID & Chr(2) & "0"))
                                End If
                            Next
                        End SyncLock
                    End If
                End If
                ' IsLogin is cleared before the entry is removed, so broadcasts already holding
                ' this object skip it.
                TempUserClass.IsLogin = False
                SyncLock UserClassList
                    ' Remove uses UserID, which login stored lower-cased, so it matches the key
                    ' login added.
                    UserClassList.Remove(TempUserClass.UserID)
                End SyncLock
            End If
        Catch
        Finally
            ' Setting the local variable to Nothing affects only this variable, not the Class_User
            ' object other code still holds.
            TempUserClass = Nothing
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Saves the decrypted payload as the caller's nickname through a parameterized update. It then
    ''' sends an AD notice with the ID and new nickname to every logged-in session, the caller
    ''' included. The digit after AD is 1 on success, 2 when the update threw and 9 when Connect
    ''' failed. The notice goes out in all three cases, and no reply carries the transaction code.
    ''' </summary>
    Public Sub ProcessChangeMyNickName(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempUser As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                Try
                    With MessengerDatabase
                        ' The nickname is bound as a parameter and not through SqlText, so quotes
                        ' in it reach the column unchanged.
                        .DBCommand.CommandText = "Update TB_Member Set UserNickName = @UserNickName Where LoginID = @LoginID"
                        .DBCommand.Parameters.Add("@UserNickName", OleDb.OleDbType.VarChar, TransData.Length)
                        .DBCommand.Parameters.Add("@LoginID", OleDb.OleDbType.VarChar, TempUserClass.UserID.Length)
                        .DBCommand.Parameters("@UserNickName").Value = TransData
                        .DBCommand.Parameters("@LoginID").Value = TempUserClass.UserID
                        .DBCommand.ExecuteNonQuery()
                    End With
                Catch
                    ResultValue = 2
                Finally
                    ' The shared DBCommand's parameters are cleared whether or not the update
                    ' threw, so no names are left behind for later commands on this object.
                    MessengerDatabase.DBCommand.Parameters.Clear()
                End Try
            Else
                ResultValue = 9
            End If
            SyncLock UserClassList
                For Each TempUser In UserClassList.Values
                    ' Unlike the login and logout notices, this filter does not exclude the
                    ' sender. The caller's own client gets the AD notice too, and that is its only
                    ' confirmation.
                    If (TempUser.IsLogin) And (TempUser.UserID.Length > 0) Then
                        TempUser.SendData("AD" & ResultValue.ToString & Crypt2.EncryptData(TempUserClass.UserID & Chr(2) & TransData))
                    End If
                Next
            End SyncLock
        Catch
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Stores the payload as the caller's UserState, then sends an AE notice to every logged-in
    ''' session, the caller included, with ID, new state, IP and port. The Boolean from Execute is
    ''' not consulted, so the digit is 1 unless Connect failed (9). The state is passed on as given:
    ''' a payload of "2" goes out as ID Chr(2) "2" Chr(2) IP Chr(2) port.
    ''' </summary>
    Public Sub ProcessChangeMyState(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String
        Dim TempUser As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                ' The state text goes through SqlText and is stored as typed. Login stores '1' and
                ' logout stores '0' in this same column.
                TempQuery = "Update TB_Member Set UserState = '" & SqlText(TransData) & "' Where LoginID = '" & TempUserClass.UserID & "'"
                MessengerDatabase.Execute(TempQuery)
            Else
                ResultValue = 9
            End If
            SyncLock UserClassList
                For Each TempUser In UserClassList.Values
                    If (TempUser.IsLogin) And (TempUser.UserID.Length > 0) Then
                        TempUser.SendData("AE" & ResultValue.ToString & Crypt2.EncryptData(TempUserClass.UserID & Chr(2) & TransData & Chr(2) & TempUserClass.UserIP & Chr(2) & TempUserClass.UserPort))
                    End If
                Next
            End SyncLock
        Catch
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds for the caller the four list sections that login sends after its own profile
    ''' section: company groups, all members, private groups and private friends, in the same field
    ''' layouts. The first three sections end with Chr(3). The friends section has none, and the
    ''' link and unread-count sections that login adds are absent. Codes 4 to 7 show which section's
    ''' read failed, 9 means no connection and 3 an exception.
    ''' </summary>
    Public Sub ProcessRefreshUserListInfo(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then

                Dim TempDataStringBuilder As New StringBuilder

                ' This company-group query and the three below are the ones login runs, so a
                ' change to a column list here needs the same change there.
                TempQuery = "Select GroupID, GroupName, ParentGroupID From TB_CompanyGroup Order by GroupOrder"
                MessengerDatabase.Close()
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    While MessengerDatabase.ReadNext()
                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(1))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                        TempDataStringBuilder.Append(Chr(2))
                    End While
                Else
                    ResultValue = 4
                    TransData = ""
                End If

                ' Each section is closed even when its read failed, so the client can split the
                ' data on Chr(3) at fixed positions.
                TempDataStringBuilder.Append(Chr(3))

                TempQuery = "Select M.GroupID, M.LoginID, M.UserName, P.PositionName, M.UserNickName, M.UserState, M.UserTel, M.UserHP, C.GroupName, M.UserIP "
                TempQuery = TempQuery & "From TB_Member M, TB_CompanyGroup C, TB_CompanyPosition P "
                TempQuery = TempQuery & "Where M.GroupID = C.GroupID And M.PositionID = P.PositionID "
                TempQuery = TempQuery & "Order by P.PositionOrder, M.UserName"
                MessengerDatabase.Close()
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    While MessengerDatabase.ReadNext()
                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(LCase(MessengerDatabase.Read(1)))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(3))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(4))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(5))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(6))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(7))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(8))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(9))
                        TempDataStringBuilder.Append(Chr(2))
                    End While
                Else
                    ResultValue = 5
                    TransData = ""
                End If

                TempDataStringBuilder.Append(Chr(3))


                TempQuery = "Select GroupID, GroupName From TB_PrivateGroup Where LoginID = '" & TempUserClass.UserID & "'"
                MessengerDatabase.Close()
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    While MessengerDatabase.ReadNext()
                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(1))
                        TempDataStringBuilder.Append(Chr(2))
                    End While
                Else
                    ResultValue = 6
                    TransData = ""
                End If

                TempDataStringBuilder.Append(Chr(3))

                TempQuery = "Select P.GroupID, P.FriendID, M.UserName, T.PositionName, M.UserNickName, M.UserState, M.UserTel, M.UserHP, (Select GroupName From TB_CompanyGroup Where GroupID = M.GroupID), M.UserIP "
                TempQuery = TempQuery & "From TB_PrivateFriend P, TB_Member M, TB_CompanyPosition T "
                TempQuery = TempQuery & "Where P.LoginID = '" & TempUserClass.UserID & "' And P.FriendID = M.LoginID And M.PositionID = T.PositionID "
                MessengerDatabase.Close()
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    While MessengerDatabase.ReadNext()
                        TempDataStringBuilder.Append(MessengerDatabase.Read(0))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(LCase(MessengerDatabase.Read(1)))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(2))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(3))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(4))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(5))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(6))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(7))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(8))
                        TempDataStringBuilder.Append(Chr(2))
                        TempDataStringBuilder.Append(MessengerDatabase.Read(9))
                        TempDataStringBuilder.Append(Chr(2))
                    End While
                Else
                    ResultValue = 7
                    TransData = ""
                End If

                ' A failure code from a section query does not stop the sections after it, so
                ' partial data is returned alongside a code of 4 to 7.
                TransData = TempDataStringBuilder.ToString()
            Else
                TransData = ""
                ResultValue = 9
            End If
        Catch
            ResultValue = 3
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Creates a private group for the caller, named by the payload, and replies with its new ID
    ''' and name. The codes are 2 when the caller already has a group with that name, 4 when reading
    ''' the new ID failed, 9 when Connect fails and 5 on any exception, including one raised by the
    ''' insert.
    ''' </summary>
    Public Sub ProcessCreatePrivateGroup(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                ' The N prefix makes the literal a Unicode string for the name comparison. The
                ' check is per owner, so two users may each have a group with the same name.
                TempQuery = "Select Count(GroupID) From TB_PrivateGroup Where LoginID = '" & TempUserClass.UserID & "' And GroupName = N'" & SqlText(TransData) & "'"
                If MessengerDatabase.ExecuteCount(TempQuery) > 0 Then
                    ResultValue = 2
                    TransData = ""
                Else
                    Try
                        MessengerDatabase.Close()
                        With MessengerDatabase
                            .DBCommand.CommandText = "Insert Into TB_PrivateGroup (LoginID, GroupName) Values (@LoginID, @GroupName)"
                            .DBCommand.Parameters.Add("@LoginID", OleDb.OleDbType.VarChar, TempUserClass.UserID.Length)
                            .DBCommand.Parameters.Add("@GroupName", OleDb.OleDbType.VarChar, TransData.Length)
                            .DBCommand.Parameters("@LoginID").Value = TempUserClass.UserID
                            .DBCommand.Parameters("@GroupName").Value = TransData
                            .DBCommand.ExecuteNonQuery()
                        End With
                    Catch
                        ' Rethrowing sends an insert failure to the outer Catch (code 5). The
                        ' Finally below still clears the parameters first.
                        Throw
                    Finally
                        MessengerDatabase.DBCommand.Parameters.Clear()
                    End Try
                    MessengerDatabase.Close()
                    ' The new ID is taken as the highest GroupID the caller owns after the insert.
                    ' If that value is 9 and the name is "Work", the reply data is "9" Chr(2)
                    ' "Work".
                    TempQuery = "Select Max(GroupID) From TB_PrivateGroup Where LoginID = '" & TempUserClass.UserID & "'"
                    If MessengerDatabase.ExecuteRead(TempQuery) Then
                        MessengerDatabase.ReadNext()
                        TransData = MessengerDatabase.Read(0) & Chr(2) & TransData
                    Else
                        ResultValue = 4
                        TransData = ""
                    End If
                End If
            Else
                TransData = ""
                ResultValue = 9
            End If
        Catch
            ResultValue = 5
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Renames one of the caller's private groups. The payload, split on Chr(2), is the group ID, a
    ''' second field and the new name. The second field plays no part in the update, but all three
    ''' are echoed back in every reply. The codes are 2 when the caller already has a group with the
    ''' new name, 9 when Connect fails and 4 on an exception outside the update.
    ''' </summary>
    Public Sub ProcessRenamePrivateGroup(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))
        ResultValue = 1
        ' The split happens before the Try, but indexing fields 0 to 2 happens inside it, so a
        ' short payload is caught and answered. In that case the echo in the Catch indexes again.
        TempData = Split(TransData, Chr(2))

        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Select Count(GroupID) From TB_PrivateGroup Where LoginID = '" & TempUserClass.UserID & "' And GroupName = N'" & SqlText(TempData(2)) & "'"
                If MessengerDatabase.ExecuteCount(TempQuery) > 0 Then
                    ResultValue = 2
                    TransData = TempData(0) & Chr(2) & TempData(1) & Chr(2) & TempData(2)
                Else
                    Try
                        MessengerDatabase.Close()
                        With MessengerDatabase
                            .DBCommand.CommandText = "Update TB_PrivateGroup Set GroupName = @GroupName Where GroupID = @GroupID  And LoginID = @LoginID"
                            .DBCommand.Parameters.Add("@GroupName", OleDb.OleDbType.VarChar, TempData(2).Length)
                            ' GroupID is declared as a four-byte integer and given the text of
                            ' field 0 as its value. The update also requires the caller's LoginID,
                            ' so only a group the caller owns is renamed.
                            .DBCommand.Parameters.Add("@GroupID", OleDb.OleDbType.Integer, 4)
                            .DBCommand.Parameters.Add("@LoginID", OleDb.OleDbType.VarChar, TempUserClass.UserID.Length)
                            .DBCommand.Parameters("@GroupName").Value = TempData(2)
                            .DBCommand.Parameters("@GroupID").Value = TempData(0)
                            .DBCommand.Parameters("@LoginID").Value = TempUserClass.UserID
                            .DBCommand.ExecuteNonQuery()
                        End With
                    Catch
                    Finally
                        ' Errors from the update stop at the empty inner Catch, so after the
                        ' duplicate check passes, the code is 1 whether or not a row changed.
                        MessengerDatabase.DBCommand.Parameters.Clear()
                    End Try
                    TransData = TempData(0) & Chr(2) & TempData(1) & Chr(2) & TempData(2)
                End If
            Else
                ResultValue = 9
                TransData = TempData(0) & Chr(2) & TempData(1) & Chr(2) & TempData(2)
            End If
        Catch
            ResultValue = 4
            TransData = TempData(0) & Chr(2) & TempData(1) & Chr(2) & TempData(2)
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Deletes one of the caller's private groups, but only when no private friend row still refers
    ''' to it. The codes are 1 with the group ID echoed, 2 when friends remain, 3 when the delete
    ''' reports failure, 9 when Connect fails and 4 on an exception.
    ''' </summary>
    Public Sub ProcessDeletePrivateGroup(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Select Count(ID) From TB_PrivateFriend Where LoginID = '" & TempUserClass.UserID & "' And GroupID = '" & SqlText(TransData) & "'"
                ' A group holding two friend rows answers 2 and stays. The friends must first be
                ' moved with ProcessReplacePrivateUser or removed with ProcessDeletePrivateUser.
                If MessengerDatabase.ExecuteCount(TempQuery) = 0 Then
                    TempQuery = "Delete From TB_PrivateGroup Where GroupID = '" & SqlText(TransData) & "' And LoginID = '" & TempUserClass.UserID & "'"
                    MessengerDatabase.Close()
                    ' On success TransData still holds the requested group ID, and that is what
                    ' the reply echoes.
                    If MessengerDatabase.Execute(TempQuery) Then
                    Else
                        ResultValue = 3
                        TransData = ""
                    End If
                Else
                    ResultValue = 2
                    TransData = ""
                End If
            Else
                TransData = ""
                ResultValue = 9
            End If
        Catch
            ResultValue = 4
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Adds a friend to one of the caller's private groups. The payload is group ID, then friend
    ''' ID. The codes are 2 when that friend is already in that group, 9 when Connect fails and 5 on
    ''' an exception. On 1 the reply echoes group and friend. Because the duplicate check includes
    ''' GroupID, the same friend may sit in several groups.
    ''' </summary>
    Public Sub ProcessCreatePrivateUser(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))
        ResultValue = 1
        TempData = Split(TransData, Chr(2))

        Try
            If MessengerDatabase.Connect Then
                ' The count query runs before the parameterized insert on the same object. Close
                ' in the inner Try then precedes the insert.
                TempQuery = "Select Count(LoginID) From TB_PrivateFriend Where LoginID = '" & TempUserClass.UserID & "' And FriendID = '" & SqlText(TempData(1)) & "' And GroupID = '" & SqlText(TempData(0)) & "'"
                If MessengerDatabase.ExecuteCount(TempQuery) > 0 Then
                    ResultValue = 2
                    TransData = ""
                Else
                    Try
                        MessengerDatabase.Close()
                        With MessengerDatabase
                            .DBCommand.CommandText = "Insert Into TB_PrivateFriend (LoginID, GroupID, FriendID) Values (@LoginID, @GroupID, @FriendID)"
                            .DBCommand.Parameters.Add("@LoginID", OleDb.OleDbType.VarChar, TempUserClass.UserID.Length)
                            .DBCommand.Parameters.Add("@GroupID", OleDb.OleDbType.Integer, 4)
                            .DBCommand.Parameters.Add("@FriendID", OleDb.OleDbType.VarChar, TempData(1).Length)
                            .DBCommand.Parameters("@LoginID").Value = TempUserClass.UserID
                            .DBCommand.Parameters("@GroupID").Value = TempData(0)
                            .DBCommand.Parameters("@FriendID").Value = TempData(1)
                            .DBCommand.ExecuteNonQuery()
                        End With
                    Catch
                    Finally
                        MessengerDatabase.DBCommand.Parameters.Clear()
                    End Try
                    ' The echo is built after the inner Try, so it is sent with code 1 even when
                    ' the empty inner Catch absorbed an error from the insert.
                    TransData = TempData(0) & Chr(2) & TempData(1)
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 5
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Removes a friend from one of the caller's private groups. The payload is group ID, then
    ''' friend ID. On 1 the payload is echoed back unchanged. The other codes are 2 when Execute
    ''' reports failure, 9 when Connect fails and 3 on an exception.
    ''' </summary>
    Public Sub ProcessDeletePrivateUser(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))
        ResultValue = 1
        TempData = Split(TransData, Chr(2))

        Try
            If MessengerDatabase.Connect Then
                ' LoginID comes from the session, so only the caller's own friend rows can match.
                TempQuery = "Delete From TB_PrivateFriend Where LoginID = '" & TempUserClass.UserID & "' And GroupID = '" & SqlText(TempData(0)) & "' And FriendID = '" & SqlText(TempData(1)) & "'"
                If MessengerDatabase.Execute(TempQuery) Then
                Else
                    ResultValue = 2
                    TransData = ""
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 3
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Moves a friend from one of the caller's private groups to another. Field 0 is the current
    ''' group, field 1 the friend and field 2 the target group. "4" Chr(2) "abc" Chr(2) "7" changes
    ''' the caller's row for friend abc from group 4 to group 7 and echoes the payload with code 1.
    ''' Failures give 2, 9 or 3, as in ProcessDeletePrivateUser.
    ''' </summary>
    Public Sub ProcessReplacePrivateUser(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))
        ResultValue = 1
        TempData = Split(TransData, Chr(2))

        Try
            If MessengerDatabase.Connect Then
                ' No check is made that the target group exists or belongs to the caller. The
                ' statement only changes GroupID on the caller's own row.
                TempQuery = "Update TB_PrivateFriend Set GroupID = '" & SqlText(TempData(2)) & "' Where LoginID = '" & TempUserClass.UserID & "' And FriendID = '" & SqlText(TempData(1)) & "' And GroupID = '" & SqlText(TempData(0)) & "'"
                If MessengerDatabase.Execute(TempQuery) Then
                Else
                    ResultValue = 2
                    TransData = ""
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 3
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Relays a chat message to online recipients without touching the database. The payload uses
    ''' Crypt3, and field 2 is the recipient list, with IDs separated by Chr(3). Each listed ID
    ''' other than the sender's receives the whole payload re-encoded under the request's
    ''' transaction code with digit 1. The sender gets no reply.
    ''' </summary>
    Public Sub ProcessSendMessage(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim UserList() As String
        Dim TempUserClass As Class_User
        Dim TempUserClass2 As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt3.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1

        TempData = Split(TransData, Chr(2))
        ' A trailing Chr(3) in the list yields an empty last ID, which the length test below
        ' skips.
        UserList = Split(TempData(2), Chr(3))

        For Each TempUserID In UserList
            If (TempUserID.Length > 0) And (TempUserID <> TempUserClass.UserID) Then
                ' The lock is taken once per recipient and held while SendData runs, so other
                ' threads needing UserClassList wait for each send.
                SyncLock UserClassList
                    Try
                        ' An ID with no online session produces no usable entry. The resulting
                        ' exception is absorbed by the empty Catch, and the loop moves on. IDs
                        ' must match exactly, so they need the lower-case form used by the member
                        ' lists.
                        TempUserClass2 = UserClassList.Item(TempUserID)
                        TempUserClass2.SendData(TransactionCode & ResultValue.ToString & Crypt3.EncryptData(TransData))
                    Catch
                    End Try
                End SyncLock
            End If
        Next

    End Sub

    ''' <summary>
    ''' Deletes one memo from the caller's inbox. When no other recipient still holds a copy of that
    ''' memo, it also deletes the memo's stored attachment files. The payload is the memo ID. On
    ''' success the ID is echoed back with code 1; the other codes are 9 when Connect fails and 2 on
    ''' an exception.
    ''' </summary>
    Public Sub ProcessReceiveMemoDelete(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim TempMemoID As String
        Dim TempFileName As String
        Dim ResultValue As Int32
        Dim TempQuery As String
        Dim i As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        TempMemoID = ""
        TempFileName = ""
        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                ' The memo row is read before it is deleted, because the file names are needed
                ' afterward.
                TempQuery = "Select MemoID, FileName From TB_GetMemoBox Where MemoID = '" & SqlText(TransData) & "' And DestinationID = '" & TempUserClass.UserID & "'"
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    ' If several rows match, the values from the last one are kept.
                    While MessengerDatabase.ReadNext
                        TempMemoID = MessengerDatabase.Read(0)
                        TempFileName = MessengerDatabase.Read(1)
                    End While
                End If
                TempQuery = "Delete From TB_GetMemoBox Where MemoID = '" & SqlText(TransData) & "' And DestinationID = '" & TempUserClass.UserID & "'"
                MessengerDatabase.Close()
                MessengerDatabase.Execute(TempQuery)
                ' An empty FileName, or a memo not found for this caller, skips file cleanup
                ' entirely.
                If TempFileName <> "" Then
                    TempQuery = "Select Count(MemoID) From TB_GetMemoBox Where MemoID = '" & SqlText(TempMemoID) & "'"
                    ' Stored files are named by memo ID alone, so they are removed only when no
                    ' TB_GetMemoBox row with that ID remains. With two recipients, the first
                    ' deletion keeps the files and the second removes them.
                    If MessengerDatabase.ExecuteCount(TempQuery) = 0 Then
                        TempData = Split(TempFileName, Chr(3))
                        ' FileName holds entries separated by Chr(3), and only even indexes are
                        ' taken as file names. "a.txt" Chr(3) "p" Chr(3) "b.png" Chr(3) "q" yields
                        ' a.txt and b.png, and the odd entries are skipped.
                        For i = 0 To TempData.GetUpperBound(0) Step 2
                            ' Each stored name is the memo ID, an underscore and the file name, so
                            ' memo 42 with a.txt is looked for as 42_a.txt. GetFileName keeps only
                            ' the text after the last path separator in that combined name.
                            If My.Computer.FileSystem.FileExists(ServerInfo.FileStorageFolder & ".\" & System.IO.Path.GetFileName(TempMemoID & "_" & TempData(i))) Then
                                ' A file that cannot be deleted is skipped without changing the
                                ' result code or stopping the loop.
                                Try
                                    My.Computer.FileSystem.DeleteFile(ServerInfo.FileStorageFolder & ".\" & System.IO.Path.GetFileName(TempMemoID & "_" & TempData(i)))
                                Catch
                                End Try
                            End If
                        Next
                    End If
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 2
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))

        End Try

    End Sub

    ''' <summary>
    ''' Removes one recipient from a memo in the caller's sent box, and deletes the memo itself once
    ''' no recipients remain. The payload is memo ID, then recipient ID. The codes are 1 with the
    ''' payload echoed, 9 when Connect fails and 2 on an exception.
    ''' </summary>
    Public Sub ProcessSendMemoDelete(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))
        ResultValue = 1
        TempData = Split(TransData, Chr(2))

        Try
            If MessengerDatabase.Connect Then
                ' The subquery limits the delete to memos whose SenderID is the caller, so another
                ' user's sent memo cannot lose recipients here.
                TempQuery = "Delete From TB_SendDetailMemoBox Where MemoID = '" & SqlText(TempData(0)) & "' And DestinationID = '" & SqlText(TempData(1)) & "' And MemoID In (Select MemoID From TB_SendMemoBox Where SenderID = '" & TempUserClass.UserID & "')"
                MessengerDatabase.Execute(TempQuery)
                TempQuery = "Select Count(ID) From TB_SendDetailMemoBox Where MemoID = '" & SqlText(TempData(0)) & "'"
                MessengerDatabase.Close()
                ' With recipients abc and def, removing abc leaves one detail row and keeps the
                ' memo. Removing def afterward leaves zero rows and deletes the TB_SendMemoBox
                ' row.
                If MessengerDatabase.ExecuteCount(TempQuery) = 0 Then
                    TempQuery = "Delete From TB_SendMemoBox Where MemoID = '" & SqlText(TempData(0)) & "' And SenderID = '" & TempUserClass.UserID & "'"
                    MessengerDatabase.Close()
                    MessengerDatabase.Execute(TempQuery)
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 2
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing

            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Marks a received memo as read for the caller in two places: the sender's tracking table,
    ''' together with the read time, and the caller's inbox. It then sends the caller the new unread
    ''' count. The reply uses the fixed header AA1 and not the request's transaction code. Nothing
    ''' is sent when Connect fails or a query throws.
    ''' </summary>
    Public Sub ProcessMemoReceiveCheck(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        Try
            If MessengerDatabase.Connect Then
                ' MemoDate is set to the current local time as 14 digits, year through second.
                ' This fills the empty MemoDate that ProcessSendMemo stored for each recipient.
                TempQuery = "Update TB_SendDetailMemoBox Set ReadFlag = '1', MemoDate = '" & Format(Now, "yyyyMMddHHmmss") & "' Where MemoID = '" & SqlText(TransData) & "' And DestinationID = '" & TempUserClass.UserID & "'"
                MessengerDatabase.Execute(TempQuery)
                TempQuery = "Update TB_GetMemoBox Set ReadFlag = '1' Where MemoID = '" & SqlText(TransData) & "' And DestinationID = '" & TempUserClass.UserID & "'"
                MessengerDatabase.Close()
                MessengerDatabase.Execute(TempQuery)
                TempQuery = "Select Count(MemoID) From TB_GetMemoBox Where DestinationID = '" & TempUserClass.UserID & "' And ReadFlag = '0'"
                MessengerDatabase.Close()
                TransData = MessengerDatabase.ExecuteCount(TempQuery)
                ' The count is sent after both updates, so it already excludes the memo just read.
                TempUserClass.SendData("AA1" & Crypt2.EncryptData(TransData))
            End If
        Catch
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Delivers a memo into each listed recipient's inbox and notifies those online, without
    ''' writing a sent-box copy. The fields, split on Chr(2), are: 0 memo ID, 1 sender (replaced by
    ''' the caller's UserID), 2 recipients separated by Chr(3), 3 font info, 4 memo data, 5 file
    ''' names and 6 title. Online recipients get AS notices, and Finally sends the caller an AZ
    ''' message.
    ''' </summary>
    Public Sub ProcessMemoRelay(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim UserList() As String
        Dim TempUserClass2 As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        TempData = Split(TransData, Chr(2))

        Try
            UserList = Split(TempData(2), Chr(3))
            ' Overwriting field 1 makes the stored and forwarded sender the logged-in caller,
            ' whatever the client put there.
            TempData(1) = TempUserClass.UserID
            If MessengerDatabase.Connect Then
                For Each TempUserID In UserList
                    ' The insert loop does not exclude the caller, while the notice loop below
                    ' does. A sender who lists themselves gets an inbox copy but no AS notice.
                    If (TempUserID IsNot Nothing) AndAlso (TempUserID.Length > 0) Then
                        Try
                            MessengerDatabase.Close()
                            With MessengerDatabase
                                .DBCommand.CommandText = "Insert Into TB_GetMemoBox (MemoID, DestinationID, SenderID, MemoDate, MemoTitle, MemoData, FontInfo, FileName, ReadFlag) Values (@MemoID, @DestinationID, @SenderID, @MemoDate, @MemoTitle, @MemoData, @FontInfo, @FileName, @ReadFlag)"
                                .DBCommand.Parameters.Add("@MemoID", OleDb.OleDbType.VarChar, TempData(0).Length)
                                .DBCommand.Parameters.Add("@DestinationID", OleDb.OleDbType.VarChar, TempUserID.Length)
                                .DBCommand.Parameters.Add("@SenderID", OleDb.OleDbType.VarChar, TempData(1).Length)
                                ' MemoDate is sized 14 to fit the yyyyMMddHHmmss text used for
                                ' every timestamp in this class.
                                .DBCommand.Parameters.Add("@MemoDate", OleDb.OleDbType.VarChar, 14)
                                .DBCommand.Parameters.Add("@MemoTitle", OleDb.OleDbType.VarChar, TempData(6).Length)
                                .DBCommand.Parameters.Add("@MemoData", OleDb.OleDbType.VarChar, TempData(4).Length)
                                .DBCommand.Parameters.Add("@FontInfo", OleDb.OleDbType.VarChar, TempData(3).Length)
                                .DBCommand.Parameters.Add("@FileName", OleDb.OleDbType.VarChar, TempData(5).Length)
                                .DBCommand.Parameters.Add("@ReadFlag", OleDb.OleDbType.Char, 1)
                                .DBCommand.Parameters("@MemoID").Value = TempData(0)
                                .DBCommand.Parameters("@DestinationID").Value = TempUserID
                                .DBCommand.Parameters("@SenderID").Value = TempData(1)
                                .DBCommand.Parameters("@MemoDate").Value = Format(Now, "yyyyMMddHHmmss")
                                .DBCommand.Parameters("@MemoTitle").Value = TempData(6)
                                .DBCommand.Parameters("@MemoData").Value = TempData(4)
                                .DBCommand.Parameters("@FontInfo").Value = TempData(3)
                                .DBCommand.Parameters("@FileName").Value = TempData(5)
                                .DBCommand.Parameters("@ReadFlag").Value = "0"
                                .DBCommand.ExecuteNonQuery()
                            End With
                        Catch
                        Finally
                            MessengerDatabase.DBCommand.Parameters.Clear()
                        End Try
                    End If

                Next
            Else
                ResultValue = 9
            End If
            ' Notices go out even when Connect failed, and their digit is then 9. An insert
            ' failure absorbed by the inner Catch does not change the digit.
            For Each TempUserID In UserList
                If (TempUserID <> TempUserClass.UserID) And (TempUserID.Length > 0) Then
                    SyncLock UserClassList
                        Try
                            TempUserClass2 = UserClassList.Item(TempUserID)
                            ' The AS payload gives memo ID, sender, the recipient's own ID, font
                            ' info, data, file names and title, in that order.
                            TempUserClass2.SendData("AS" & ResultValue.ToString & Crypt2.EncryptData(TempData(0) & Chr(2) & TempData(1) & Chr(2) & TempUserID & Chr(2) & TempData(3) & Chr(2) & TempData(4) & Chr(2) & TempData(5) & Chr(2) & TempData(6)))
                        Catch
                        End Try
                    End SyncLock
                End If
            Next
        Catch
            ResultValue = 2
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            ' AZ answers the caller with their ID and field 3. The digit is 2 after an exception
            ' in the main block.
            TempUserClass.SendData("AZ" & ResultValue.ToString & Crypt2.EncryptData(TempUserClass.UserID & Chr(2) & TempData(3)))
        End Try

    End Sub

    ''' <summary>
    ''' Sends a new memo. It stores one sent-box row, then a tracking row and an inbox row for each
    ''' recipient, and finally notifies the online recipients. Fields follow the layout of
    ''' ProcessMemoRelay, plus field 7, the initial ReadFlag for the sender's tracking rows. The
    ''' sent-box row keeps the whole recipient-list text as its DestinationID. The AS notice adds
    ''' that list as an eighth field.
    ''' </summary>
    Public Sub ProcessSendMemo(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempQuery As String
        Dim UserList() As String
        Dim TempUserClass2 As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        TempData = Split(TransData, Chr(2))

        Try
            UserList = Split(TempData(2), Chr(3))
            TempData(1) = TempUserClass.UserID
            ' The sent-box insert runs once, before the per-recipient loop. A failure there is
            ' absorbed by its inner Catch, and the loop still runs.
            If MessengerDatabase.Connect Then
                Try
                    MessengerDatabase.Close()
                    With MessengerDatabase
                        .DBCommand.CommandText = "Insert Into TB_SendMemoBox (MemoID, SenderID, MemoTitle, MemoData, FontInfo, DestinationID, FileName, MemoDate) Values (@MemoID, @SenderID, @MemoTitle, @MemoData, @FontInfo, @DestinationID, @FileName, @MemoDate)"
                        .DBCommand.Parameters.Add("@MemoID", OleDb.OleDbType.VarChar, TempData(0).Length)
                        .DBCommand.Parameters.Add("@SenderID", OleDb.OleDbType.VarChar, TempData(1).Length)
                        .DBCommand.Parameters.Add("@MemoTitle", OleDb.OleDbType.VarChar, TempData(6).Length)
                        .DBCommand.Parameters.Add("@MemoData", OleDb.OleDbType.VarChar, TempData(4).Length)
                        .DBCommand.Parameters.Add("@FontInfo", OleDb.OleDbType.VarChar, TempData(3).Length)
                        .DBCommand.Parameters.Add("@DestinationID", OleDb.OleDbType.VarChar, TempData(2).Length)
                        .DBCommand.Parameters.Add("@FileName", OleDb.OleDbType.VarChar, TempData(5).Length)
                        .DBCommand.Parameters.Add("@MemoDate", OleDb.OleDbType.VarChar, 14)
                        .DBCommand.Parameters("@MemoID").Value = TempData(0)
                        .DBCommand.Parameters("@SenderID").Value = TempData(1)
                        .DBCommand.Parameters("@MemoTitle").Value = TempData(6)
                        .DBCommand.Parameters("@MemoData").Value = TempData(4)
                        .DBCommand.Parameters("@FontInfo").Value = TempData(3)
                        .DBCommand.Parameters("@DestinationID").Value = TempData(2)
                        .DBCommand.Parameters("@FileName").Value = TempData(5)
                        .DBCommand.Parameters("@MemoDate").Value = Format(Now, "yyyyMMddHHmmss")
                        .DBCommand.ExecuteNonQuery()
                    End With
                Catch
                Finally
                    MessengerDatabase.DBCommand.Parameters.Clear()
                End Try
                For Each TempUserID In UserList
                    If (TempUserID IsNot Nothing) AndAlso (TempUserID.Length > 0) Then
                        ' The tracking row starts with an empty MemoDate, which
                        ' ProcessMemoReceiveCheck fills when the recipient reads the memo. Its
                        ' ReadFlag is taken from the client, while the inbox row below is inserted
                        ' with '0'.
                        TempQuery = "Insert Into TB_SendDetailMemoBox (MemoID, DestinationID, ReadFlag, MemoDate) Values ('" & SqlText(TempData(0)) & "', '" & SqlText(TempUserID) & "', '" & SqlText(TempData(7)) & "', '')"
                        MessengerDatabase.Close()
                        MessengerDatabase.Execute(TempQuery)
                        Try
                            MessengerDatabase.Close()
                            With MessengerDatabase
                                ' The inbox insert has the same column set as in ProcessMemoRelay,
                                ' listed in a different order, with each parameter added in the
                                ' order of its placeholder.
                                .DBCommand.CommandText = "Insert Into TB_GetMemoBox (MemoID, DestinationID, SenderID, MemoTitle, MemoData, FontInfo, FileName, ReadFlag, MemoDate) Values (@MemoID, @DestinationID, @SenderID, @MemoTitle, @MemoData, @FontInfo, @FileName, @ReadFlag, @MemoDate)"
                                .DBCommand.Parameters.Add("@MemoID", OleDb.OleDbType.VarChar, TempData(0).Length)
                                .DBCommand.Parameters.Add("@DestinationID", OleDb.OleDbType.VarChar, TempUserID.Length)
                                .DBCommand.Parameters.Add("@SenderID", OleDb.OleDbType.VarChar, TempData(1).Length)
                                .DBCommand.Parameters.Add("@MemoTitle", OleDb.OleDbType.VarChar, TempData(6).Length)
                                .DBCommand.Parameters.Add("@MemoData", OleDb.OleDbType.VarChar, TempData(4).Length)
                                .DBCommand.Parameters.Add("@FontInfo", OleDb.OleDbType.VarChar, TempData(3).Length)
                                .DBCommand.Parameters.Add("@FileName", OleDb.OleDbType.VarChar, TempData(5).Length)
                                .DBCommand.Parameters.Add("@ReadFlag", OleDb.OleDbType.Char, 1)
                                .DBCommand.Parameters.Add("@MemoDate", OleDb.OleDbType.VarChar, 14)
                                .DBCommand.Parameters("@MemoID").Value = TempData(0)
                                .DBCommand.Parameters("@DestinationID").Value = TempUserID
                                .DBCommand.Parameters("@SenderID").Value = TempData(1)
                                .DBCommand.Parameters("@MemoTitle").Value = TempData(6)
                                .DBCommand.Parameters("@MemoData").Value = TempData(4)
                                .DBCommand.Parameters("@FontInfo").Value = TempData(3)
                                .DBCommand.Parameters("@FileName").Value = TempData(5)
                                .DBCommand.Parameters("@ReadFlag").Value = "0"
                                .DBCommand.Parameters("@MemoDate").Value = Format(Now, "yyyyMMddHHmmss")
                                .DBCommand.ExecuteNonQuery()
                            End With
                        Catch
                        Finally
                            MessengerDatabase.DBCommand.Parameters.Clear()
                        End Try

                    End If
                Next
            Else
                ResultValue = 9
            End If
            ' As in ProcessMemoRelay, the caller and empty IDs are skipped, and offline recipients
            ' are passed over by the empty Catch.
            For Each TempUserID In UserList
                If (TempUserID <> TempUserClass.UserID) And (TempUserID.Length > 0) Then
                    SyncLock UserClassList
                        Try
                            TempUserClass2 = UserClassList.Item(TempUserID)
                            ' The trailing TempData(2) gives each recipient the full recipient
                            ' list.
                            TempUserClass2.SendData("AS" & ResultValue.ToString & Crypt2.EncryptData(TempData(0) & Chr(2) & TempData(1) & Chr(2) & TempUserID & Chr(2) & TempData(3) & Chr(2) & TempData(4) & Chr(2) & TempData(5) & Chr(2) & TempData(6) & Chr(2) & TempData(2)))
                        Catch
                        End Try
                    End SyncLock
                End If
            Next
        Catch
            ResultValue = 2
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            ' The confirmation to the caller matches ProcessMemoRelay's AZ message.
            TempUserClass.SendData("AZ" & ResultValue.ToString & Crypt2.EncryptData(TempUserClass.UserID & Chr(2) & TempData(3)))
        End Try

    End Sub

    ''' <summary>
    ''' Relays a file-transfer request to the online recipients listed in field 2, forwarding the
    ''' whole Crypt3 payload under the request's transaction code. Nothing is stored, and the sender
    ''' gets no reply.
    ''' </summary>
    Public Sub ProcessRequestFileWork(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim UserList() As String
        Dim TempUserClass As Class_User
        Dim TempUserClass2 As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt3.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        TempData = Split(TransData, Chr(2))
        ' The split runs before the Try, so a payload with fewer than three fields throws out of
        ' this method instead of being absorbed.
        UserList = Split(TempData(2), Chr(3))

        Try
            For Each TempUserID In UserList
                If (TempUserID <> TempUserClass.UserID) And (TempUserID.Length > 0) Then
                    SyncLock UserClassList
                        Try
                            TempUserClass2 = UserClassList.Item(TempUserID)
                            TempUserClass2.SendData(TransactionCode & ResultValue.ToString & Crypt3.EncryptData(TransData))
                        Catch
                        End Try
                    End SyncLock
                End If
            Next
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Starts or ends an upload of a memo attachment. Field 0 is the action, fields 1 and 2 are two
    ''' name parts, and for action "1" field 3 is a number passed to Class_Memo. Action "1" creates
    ''' a mode-1 Class_Memo. If its FileCreateOpenFlag is set, the object is registered and the
    ''' reply is BI1 with both parts and InFileOffset; otherwise the reply is BI3 with the parts.
    ''' Action "2" closes the registered object and deletes the stored file. Errors get no reply.
    ''' </summary>
    Public Sub ProcessMemoFileInfo(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim TempClassMemo As Class_Memo
        Dim TempData() As String
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1

        TempData = Split(TransData, Chr(2))

        Try
            ' CLng in the constructor call throws for non-numeric text, and the empty outer Catch
            ' then ends the call without a reply.
            If TempData(0) = "1" Then
                TempClassMemo = New Class_Memo(1, TempData(1), TempData(2), CLng(TempData(3)))
                If TempClassMemo.FileCreateOpenFlag Then
                    ' The key ends in _1, separate from the _2 that ProcessMemoDownFileInfo uses
                    ' for the same file. Parts 42 and a.txt give the key 42_a.txt_1.
                    MemoClassList.Add(TempData(1) & "_" & TempData(2) & "_1", TempClassMemo)
                    TransData = TempData(1) & Chr(2) & TempData(2) & Chr(2) & TempClassMemo.InFileOffset.ToString
                    TempUserClass.SendData("BI" & ResultValue.ToString & Crypt4.EncryptData(TransData))
                Else
                    TempClassMemo = Nothing
                    ' The string "3" becomes the integer 3 on assignment.
                    ResultValue = "3"
                    TransData = TempData(1) & Chr(2) & TempData(2)
                    TempUserClass.SendData("BI" & ResultValue.ToString & Crypt4.EncryptData(TransData))
                End If
            ElseIf TempData(0) = "2" Then
                ' Only objects registered under _1 by action "1" are found. An unknown key throws
                ' into the empty Catch.
                TempClassMemo = MemoClassList.Item(TempData(1) & "_" & TempData(2) & "_1")
                TempClassMemo.Close()
                TempClassMemo = Nothing
                ' The file deleted is part1_part2 without the suffix, for example 42_a.txt, the
                ' same naming ProcessReceiveMemoDelete looks for.
                System.IO.File.Delete(ServerInfo.FileStorageFolder & ".\" & System.IO.Path.GetFileName(TempData(1) & "_" & TempData(2)))
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Opens or closes the download side of a memo attachment. Action "1" creates a mode-2
    ''' Class_Memo with 0 as its last argument. On success it is registered under part1_part2_2 and
    ''' nothing is sent. On failure the reply is BK3 with part 1. Action "2" closes the registered
    ''' object, and the stored file is left in place.
    ''' </summary>
    Public Sub ProcessMemoDownFileInfo(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim TempClassMemo As Class_Memo
        Dim TempData() As String
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1

        TempData = Split(TransData, Chr(2))

        Try
            If TempData(0) = "1" Then
                TempClassMemo = New Class_Memo(2, TempData(1), TempData(2), 0)
                If TempClassMemo.FileCreateOpenFlag Then
                    ' The _2 suffix keeps this entry apart from an upload of the same file under
                    ' _1, and ProcessMemoDownFileData looks it up by that suffix.
                    MemoClassList.Add(TempData(1) & "_" & TempData(2) & "_2", TempClassMemo)
                Else
                    TempClassMemo = Nothing
                    ResultValue = 3
                    ' Only name part 1 is returned with the failure, unlike the upload side, which
                    ' returns both parts.
                    TempUserClass.SendData("BK" & ResultValue.ToString & Crypt4.EncryptData(TempData(1)))
                End If
            ElseIf TempData(0) = "2" Then
                ' No reply is sent for closing, and errors such as an unknown key are absorbed by
                ' the empty Catch.
                TempClassMemo = MemoClassList.Item(TempData(1) & "_" & TempData(2) & "_2")
                TempClassMemo.Close()
                TempClassMemo = Nothing
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Passes one chunk, field 2, to the upload object registered under part0_part1_1. A BI1 reply
    ''' carrying the current InFileOffset goes out only when FileDataWrite returns False; a True
    ''' result sends nothing. A missing key, or any other error, is absorbed with no reply.
    ''' </summary>
    Public Sub ProcessMemoFileData(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim TempClassMemo As Class_Memo
        Dim TempData() As String
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        TempData = Split(TransData, Chr(2))

        Try
            TempClassMemo = MemoClassList.Item(TempData(0) & "_" & TempData(1) & "_1")
            ' The BI1 reply here has the same layout as the one action "1" of ProcessMemoFileInfo
            ' sends: name parts and offset.
            If TempClassMemo.FileDataWrite(TempData(2)) = False Then
                TransData = TempData(0) & Chr(2) & TempData(1) & Chr(2) & TempClassMemo.InFileOffset.ToString
                TempUserClass.SendData("BI" & ResultValue.ToString & Crypt4.EncryptData(TransData))
            Else
                TempClassMemo = Nothing
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Reads the next chunk from the download object registered under part0_part1_2, at the offset
    ''' given in field 2. It answers BK1 with the two name parts, a Chr(2) after each, and the chunk
    ''' appended. Any error instead answers BK2 with the two name parts.
    ''' </summary>
    Public Sub ProcessMemoDownFileData(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim ReceiveData As String
        Dim TempUserClass As Class_User
        Dim TempClassMemo As Class_Memo
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim FileEnd As Boolean

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        ReceiveData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        TransData = ""
        ResultValue = 1

        TempData = Split(ReceiveData, Chr(2))

        Try
            TempClassMemo = MemoClassList.Item(TempData(0) & "_" & TempData(1) & "_2")
            TransData = TempData(0) & Chr(2) & TempData(1) & Chr(2)

            ' FileEnd starts as False, is passed to FileDataRead, and is checked after the reply
            ' has been sent.
            TransData = TransData & TempClassMemo.FileDataRead(CLng(TempData(2)), FileEnd)
            TempUserClass.SendData("BK" & ResultValue.ToString & Crypt4.EncryptData(TransData))
            ' Only the local reference is dropped at file end. The MemoClassList entry stays until
            ' action "2" of ProcessMemoDownFileInfo.
            If FileEnd Then
                TempClassMemo = Nothing
            End If
        Catch
            ' The GoTo leaves the Catch so that the error reply is built outside the Try.
            GoTo GetFileDataError
        End Try

        ' Exit Sub keeps the success path from falling through into the error label below.
        Exit Sub

GetFileDataError:
        ResultValue = 2
        TempUserClass.SendData("BK" & ResultValue.ToString & Crypt4.EncryptData(TempData(0) & Chr(2) & TempData(1)))

    End Sub

    ''' <summary>
    ''' Returns the memo ID and body of one memo in the caller's inbox, joined by Chr(2). When no
    ''' row matches, TransData still holds the requested ID, so the reply is code 1 carrying only
    ''' that ID and no Chr(2). The other codes are 2 for a failed read, 9 when Connect fails and 3
    ''' on an exception.
    ''' </summary>
    Public Sub ProcessReceiveMemoData(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Select MemoID, MemoData From TB_GetMemoBox Where MemoID = '" & SqlText(TransData) & "' And DestinationID = '" & TempUserClass.UserID & "'"
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    ' ReadNext is called once, so only the first matching row is used.
                    If (MessengerDatabase.ReadNext) Then
                        TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1)
                    End If
                Else
                    ResultValue = 2
                    TransData = ""
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 3
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Works like ProcessReceiveMemoData, but reads from the caller's sent box. A memo is found
    ''' only if the caller is its SenderID, and an unmatched ID is echoed alone with code 1.
    ''' </summary>
    Public Sub ProcessSendMemoData(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                ' SenderID is the ID that ProcessSendMemo stored from the session, so sent memos
                ' are matched to their sender.
                TempQuery = "Select MemoID, MemoData From TB_SendMemoBox Where MemoID = '" & SqlText(TransData) & "' And SenderID = '" & TempUserClass.UserID & "'"
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    If (MessengerDatabase.ReadNext) Then
                        TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1)
                    End If
                Else
                    ResultValue = 2
                    TransData = ""
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 3
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Returns the ID and content of one dialog the caller saved, joined by Chr(2). The no-row echo
    ''' and the codes 2, 9 and 3 behave as in ProcessReceiveMemoData.
    ''' </summary>
    Public Sub ProcessDialogData(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                ' UserID is the session ID stored by ProcessDialogSave, so only the caller's own
                ' dialogs match.
                TempQuery = "Select DialogID, DialogData From TB_DialogBox Where DialogID = '" & SqlText(TransData) & "' And UserID = '" & TempUserClass.UserID & "'"
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    If (MessengerDatabase.ReadNext) Then
                        TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1)
                    End If
                Else
                    ResultValue = 2
                    TransData = ""
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 3
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Returns eight profile fields of any member named by the payload, each followed by Chr(2):
    ''' ID, name, position name, nickname, UserTel, UserHP, UserEmail and PhotoImage. An unknown ID
    ''' answers code 1 with empty data. The codes 2, 9 and 3 follow the pattern of the other
    ''' single-read handlers.
    ''' </summary>
    Public Sub ProcessProfile(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String
        Dim i As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Select LoginID, UserName, (Select PositionName From TB_CompanyPosition Where PositionID = TB_Member.PositionID), UserNickName, UserTel, UserHP, UserEmail, PhotoImage "
                TempQuery = TempQuery & "From TB_Member Where LoginID = '" & SqlText(TransData) & "'"
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    Dim TempDataStringBuilder As New StringBuilder
                    If MessengerDatabase.ReadNext Then
                        ' The loop bound matches the eight selected columns. Column 7 is
                        ' PhotoImage, the value ProcessProfileImage stores.
                        For i = 0 To 7
                            TempDataStringBuilder.Append(MessengerDatabase.Read(i))
                            TempDataStringBuilder.Append(Chr(2))
                        Next
                    End If
                    TransData = TempDataStringBuilder.ToString
                Else
                    ResultValue = 2
                    TransData = ""
                End If
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 3
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Streams the caller's inbox as a series of replies instead of one. Code 0 comes first and
    ''' echoes the request payload. Then comes one code 1 reply per memo, newest MemoDate first,
    ''' with seven fields each followed by Chr(2). An empty code 4 reply marks the end. Two memos
    ''' therefore produce four messages: 0, 1, 1 and 4. A failed read gives 3, no connection 9, and
    ''' an exception 2, possibly after some rows were already sent.
    ''' </summary>
    Public Sub ProcessReceiveMemoList(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Select MemoID, SenderID, MemoDate, MemoTitle, FontInfo, FileName, ReadFlag From TB_GetMemoBox Where DestinationID = '" & TempUserClass.UserID & "' Order by MemoDate Desc"
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    ' The opening code 0 tells the client a list follows. Without it, a client
                    ' could not tell an empty list from a failed one.
                    ResultValue = 0
                    TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    If MessengerDatabase.ReadNext Then
                        ResultValue = 1
                        TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1) & Chr(2) & MessengerDatabase.Read(2) & Chr(2) & MessengerDatabase.Read(3) & Chr(2) & MessengerDatabase.Read(4) & Chr(2) & MessengerDatabase.Read(5) & Chr(2) & MessengerDatabase.Read(6) & Chr(2)
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                        ' The first row is sent before the loop, so the loop handles only the rows
                        ' after it. Both paths end with the same code 4 message.
                        While MessengerDatabase.ReadNext
                            TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1) & Chr(2) & MessengerDatabase.Read(2) & Chr(2) & MessengerDatabase.Read(3) & Chr(2) & MessengerDatabase.Read(4) & Chr(2) & MessengerDatabase.Read(5) & Chr(2) & MessengerDatabase.Read(6) & Chr(2)
                            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                        End While
                        ' The code 4 end marker is sent whether or not any rows were read, so the
                        ' client can always wait for it after a 0.
                        ResultValue = 4
                        TransData = ""
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    Else
                        ResultValue = 4
                        TransData = ""
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    End If
                Else
                    ResultValue = 3
                    TransData = ""
                    TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                End If
            Else
                ResultValue = 9
                TransData = ""
                TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
            End If
        Catch
            ResultValue = 2
            TransData = ""
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Streams the caller's sent memos in the same 0, 1 per row, then 4 sequence as
    ''' ProcessReceiveMemoList. The join with TB_SendDetailMemoBox yields one row per recipient, so
    ''' a memo sent to three users produces three code 1 replies, each with that recipient's ID and
    ''' ReadFlag.
    ''' </summary>
    Public Sub ProcessSendMemoList(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        Try
            If MessengerDatabase.Connect Then
                ' Column 1 is the recipient from the tracking table, and column 6 its ReadFlag,
                ' which ProcessMemoReceiveCheck sets to '1'.
                TempQuery = "Select TB_SendMemoBox.MemoID, TB_SendDetailMemoBox.DestinationID, TB_SendMemoBox.MemoDate, TB_SendMemoBox.MemoTitle, TB_SendMemoBox.FontInfo, TB_SendMemoBox.FileName, TB_SendDetailMemoBox.ReadFlag "
                TempQuery = TempQuery & "From TB_SendMemoBox, TB_SendDetailMemoBox "
                TempQuery = TempQuery & "Where TB_SendMemoBox.SenderID = '" & TempUserClass.UserID & "' And TB_SendMemoBox.MemoID = TB_SendDetailMemoBox.MemoID "
                TempQuery = TempQuery & "Order by TB_SendMemoBox.MemoDate Desc"
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    ResultValue = 0
                    TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    If MessengerDatabase.ReadNext Then
                        ResultValue = 1
                        TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1) & Chr(2) & MessengerDatabase.Read(2) & Chr(2) & MessengerDatabase.Read(3) & Chr(2) & MessengerDatabase.Read(4) & Chr(2) & MessengerDatabase.Read(5) & Chr(2) & MessengerDatabase.Read(6) & Chr(2)
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                        While MessengerDatabase.ReadNext
                            TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1) & Chr(2) & MessengerDatabase.Read(2) & Chr(2) & MessengerDatabase.Read(3) & Chr(2) & MessengerDatabase.Read(4) & Chr(2) & MessengerDatabase.Read(5) & Chr(2) & MessengerDatabase.Read(6) & Chr(2)
                            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                        End While
                        ResultValue = 4
                        TransData = ""
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    Else
                        ResultValue = 4
                        TransData = ""
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    End If
                Else
                    ResultValue = 3
                    TransData = ""
                    TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                End If
            Else
                ResultValue = 9
                TransData = ""
                TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
            End If
        Catch
            ResultValue = 2
            TransData = ""
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Tells each online participant listed in field 1, IDs separated by Chr(3), that the caller
    ''' left. Each receives a BE1 message with the caller's ID and field 0. There is no database
    ''' work and no reply.
    ''' </summary>
    Public Sub ProcessMultiDialogExit(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim UserList() As String
        Dim TempUserClass As Class_User
        Dim TempUserClass2 As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt3.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1

        TempData = Split(TransData, Chr(2))
        ' The split runs outside any Try, so a payload without a second field throws out of this
        ' method.
        UserList = Split(TempData(1), Chr(3))

        For Each TempUserID In UserList
            If (TempUserID <> TempUserClass.UserID) And (TempUserID.Length > 0) Then
                SyncLock UserClassList
                    Try
                        TempUserClass2 = UserClassList.Item(TempUserID)
                        TempUserClass2.SendData("BE" & ResultValue.ToString & Crypt3.EncryptData(TempUserClass.UserID & Chr(2) & TempData(0)))
                    Catch
                    End Try
                End SyncLock
            End If
        Next

    End Sub

    ''' <summary>
    ''' Forwards field 0 and field 1 with the caller's ID as a BF1 message to each online ID in
    ''' field 2, skipping the caller. Offline IDs are passed over by the empty Catch.
    ''' </summary>
    Public Sub ProcessMessageInput(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim UserList() As String
        Dim TempUserClass As Class_User
        Dim TempUserClass2 As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt3.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1

        TempData = Split(TransData, Chr(2))
        ' The recipient list here is field 2, not field 1 as in ProcessMultiDialogExit.
        UserList = Split(TempData(2), Chr(3))

        For Each TempUserID In UserList
            If (TempUserID <> TempUserClass.UserID) And (TempUserID.Length > 0) Then
                SyncLock UserClassList
                    Try
                        TempUserClass2 = UserClassList.Item(TempUserID)
                        TempUserClass2.SendData("BF" & ResultValue.ToString & Crypt3.EncryptData(TempUserClass.UserID & Chr(2) & TempData(0) & Chr(2) & TempData(1)))
                    Catch
                    End Try
                End SyncLock
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves a conversation for the caller in TB_DialogBox. Field 0 is a base ID, field 2 the
    ''' participants text, field 3 the title and field 4 the content. The stored DialogID is field
    ''' 0, a dash and the current 14-digit time. No reply is sent.
    ''' </summary>
    Public Sub ProcessDialogSave(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim TempData() As String
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        TempData = Split(TransData, Chr(2))

        Try
            If MessengerDatabase.Connect Then
                Try
                    MessengerDatabase.Close()
                    With MessengerDatabase
                        .DBCommand.CommandText = "Insert Into TB_DialogBox (DialogID, UserID, DialogDateTime, DialogUser, DialogTitle, DialogData) Values (@DialogID, @UserID, @DialogDateTime, @DialogUser, @DialogTitle, @DialogData)"
                        ' The size adds 15 for the dash and the 14 timestamp digits, so a base ID
                        ' of length 3 gives 18.
                        .DBCommand.Parameters.Add("@DialogID", OleDb.OleDbType.VarChar, TempData(0).Length + 15)
                        .DBCommand.Parameters.Add("@UserID", OleDb.OleDbType.VarChar, TempUserClass.UserID.Length)
                        .DBCommand.Parameters.Add("@DialogDateTime", OleDb.OleDbType.VarChar, 14)
                        .DBCommand.Parameters.Add("@DialogUser", OleDb.OleDbType.VarChar, TempData(2).Length)
                        .DBCommand.Parameters.Add("@DialogTitle", OleDb.OleDbType.VarChar, TempData(3).Length)
                        .DBCommand.Parameters.Add("@DialogData", OleDb.OleDbType.VarChar, TempData(4).Length)
                        ' Now is read separately for the ID and for DialogDateTime. If the clock
                        ' passes a second boundary between the two reads, the two values can
                        ' differ by one second.
                        .DBCommand.Parameters("@DialogID").Value = TempData(0) & "-" & Format(Now, "yyyyMMddHHmmss")
                        .DBCommand.Parameters("@UserID").Value = TempUserClass.UserID
                        .DBCommand.Parameters("@DialogDateTime").Value = Format(Now, "yyyyMMddHHmmss")
                        .DBCommand.Parameters("@DialogUser").Value = TempData(2)
                        .DBCommand.Parameters("@DialogTitle").Value = TempData(3)
                        .DBCommand.Parameters("@DialogData").Value = TempData(4)
                        .DBCommand.ExecuteNonQuery()
                    End With
                Catch
                Finally
                    MessengerDatabase.DBCommand.Parameters.Clear()
                End Try
            Else
                ResultValue = 9
            End If
        Catch
            ResultValue = 2
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Streams the caller's saved dialogs, newest first, in the 0, 1 per row, then 4 sequence used
    ''' by the memo lists. Each row carries DialogID, UserID, DialogDateTime, DialogUser and
    ''' DialogTitle, each followed by Chr(2).
    ''' </summary>
    Public Sub ProcessDialogList(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        Try
            If MessengerDatabase.Connect Then
                ' DialogData is left out of the list. ProcessDialogData fetches it for a single
                ' dialog.
                TempQuery = "Select DialogID, UserID, DialogDateTime, DialogUser, DialogTitle From TB_DialogBox Where UserID = '" & TempUserClass.UserID & "' Order by DialogDateTime Desc"
                If MessengerDatabase.ExecuteRead(TempQuery) Then
                    ResultValue = 0
                    TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    If MessengerDatabase.ReadNext Then
                        ResultValue = 1
                        TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1) & Chr(2) & MessengerDatabase.Read(2) & Chr(2) & MessengerDatabase.Read(3) & Chr(2) & MessengerDatabase.Read(4) & Chr(2)
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                        While MessengerDatabase.ReadNext
                            TransData = MessengerDatabase.Read(0) & Chr(2) & MessengerDatabase.Read(1) & Chr(2) & MessengerDatabase.Read(2) & Chr(2) & MessengerDatabase.Read(3) & Chr(2) & MessengerDatabase.Read(4) & Chr(2)
                            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                        End While
                        ResultValue = 4
                        TransData = ""
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    Else
                        ResultValue = 4
                        TransData = ""
                        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                    End If
                Else
                    ResultValue = 3
                    TransData = ""
                    TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
                End If
            Else
                ResultValue = 9
                TransData = ""
                TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
            End If
        Catch
            ResultValue = 2
            TransData = ""
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Deletes one of the caller's saved dialogs by ID and echoes the ID with code 1. The Boolean
    ''' from Execute is not consulted, so an ID that matches nothing also answers 1. The codes 9 and
    ''' 2 mean no connection and an exception.
    ''' </summary>
    Public Sub ProcessDialogDelete(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim MessengerDatabase As New Class_Database
        Dim ResultValue As Int32
        Dim TempQuery As String

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt2.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        Try
            If MessengerDatabase.Connect Then
                TempQuery = "Delete From TB_DialogBox Where DialogID = '" & SqlText(TransData) & "' And UserID = '" & TempUserClass.UserID & "'"
                ' UserID limits the delete to the caller's own dialogs, even when another user's
                ' DialogID is sent.
                MessengerDatabase.Execute(TempQuery)
            Else
                ResultValue = 9
                TransData = ""
            End If
        Catch
            ResultValue = 2
            TransData = ""
        Finally
            MessengerDatabase.Close()
            MessengerDatabase.Disconnect()
            MessengerDatabase = Nothing
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt2.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Checks manager credentials against ServerInfo, comparing the ID without regard to case and
    ''' the password exactly. A match sets IsAdmin on the connection and answers "1"; otherwise the
    ''' answer is "2". ResultValue is 1 in both cases and 0 only when an exception occurs.
    ''' </summary>
    Public Sub ManagerLogIn(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempData() As String
        Dim ResultValue As Int32
        Dim TempUserClass As Class_User

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        TempData = Split(TransData, Chr(2))
        Try
            ' And evaluates both sides, so a payload with no password field throws here even when
            ' the ID differs, and the answer carries code 0.
            If (LCase(ServerInfo.ManagerID) = LCase(TempData(0))) And (ServerInfo.ManagerPassword = TempData(1)) Then
                TempUserClass.IsAdmin = True
                TransData = "1"
            Else
                ' A failed match does not clear an IsAdmin flag set by an earlier successful call
                ' on the same connection.
                ResultValue = 1
                TransData = "2"
            End If
        Catch
            ResultValue = 0
            TransData = "2"
        Finally
            TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))
        End Try

    End Sub

    ''' <summary>
    ''' Gives the connection its own Class_Database, which stays on the Class_User across requests
    ''' and is used by the other Manager methods. Any previous one is disconnected first. The answer
    ''' is "1" when Connect succeeds and "2" otherwise. Expected order: connect, then execute or
    ''' read, step and fetch columns, then close and disconnect.
    ''' </summary>
    Public Sub ManagerDatabaseConnect(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        ' The old object is disconnected before it is replaced, so repeating this request does not
        ' leave a previous connection open.
        If TempUserClass.Database IsNot Nothing Then TempUserClass.Database.Disconnect()
        TempUserClass.Database = New Class_Database
        If TempUserClass.Database IsNot Nothing Then
            If TempUserClass.Database.Connect Then
                TransData = "1"
            Else
                TransData = "2"
            End If
        Else
            TransData = "2"
        End If
        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))

    End Sub

    ''' <summary>
    ''' Disconnects and drops the connection's own Class_Database. The answer is "1" when Disconnect
    ''' reports success, and "2" when it fails or no object exists.
    ''' </summary>
    Public Sub ManagerDatabaseDisConnect(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        If TempUserClass.Database IsNot Nothing Then
            If TempUserClass.Database.Disconnect Then
                TransData = "1"
            Else
                TransData = "2"
            End If
            ' The field is cleared even when Disconnect failed, so ManagerDatabaseConnect must run
            ' again before any other Manager database request works.
            TempUserClass.Database = Nothing
        Else
            TransData = "2"
        End If
        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))

    End Sub

    ''' <summary>
    ''' Calls Close on the connection's own Class_Database, the call the per-request handlers make
    ''' between queries. The answer is "1" when it reports success, and "2" on failure or when no
    ''' object exists.
    ''' </summary>
    Public Sub ManagerDatabaseClose(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        If TempUserClass.Database IsNot Nothing Then
            If TempUserClass.Database.Close Then
                TransData = "1"
            Else
                TransData = "2"
            End If
        Else
            TransData = "2"
        End If
        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))

    End Sub

    ''' <summary>
    ''' Runs the decrypted payload text as a statement through the connection's own Class_Database.
    ''' The answer is "1" or "2" from Execute's Boolean, and "2" when no object exists.
    ''' </summary>
    Public Sub ManagerDatabaseExecute(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        If TempUserClass.Database IsNot Nothing Then
            ' No exception handling surrounds this call, so an exception from Execute leaves the
            ' method before any answer is sent.
            If TempUserClass.Database.Execute(TransData) Then
                TransData = "1"
            Else
                TransData = "2"
            End If
        Else
            TransData = "2"
        End If
        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))

    End Sub

    ''' <summary>
    ''' Runs the payload as a query on the connection's own Class_Database, so that later
    ''' ManagerDatabaseReadNext and ManagerDatabaseRead requests can step through its rows, as the
    ''' per-request handlers do within one call. The answer is "1" when ExecuteRead succeeds, and
    ''' "2" otherwise.
    ''' </summary>
    Public Sub ManagerDatabaseExecuteRead(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        If TempUserClass.Database IsNot Nothing Then
            If TempUserClass.Database.ExecuteRead(TransData) Then
                TransData = "1"
            Else
                TransData = "2"
            End If
        Else
            TransData = "2"
        End If
        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))

    End Sub

    ''' <summary>
    ''' Answers with the count that ExecuteCount returns for the payload query, as text. The answer
    ''' is "0" when no database exists, so "0" alone does not separate a missing connection from an
    ''' empty result.
    ''' </summary>
    Public Sub ManagerDatabaseExecuteCount(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        If TempUserClass.Database IsNot Nothing Then
            ' ToString turns the numeric count into the text that is sent, for example 12 becomes
            ' "12".
            TransData = TempUserClass.Database.ExecuteCount(TransData).ToString
        Else
            TransData = "0"
        End If
        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))

    End Sub

    ''' <summary>
    ''' Returns one column of the current row of the connection's open query. The payload is the
    ''' column index, so "2" fetches Read(2). With no database, the answer is empty data.
    ''' </summary>
    Public Sub ManagerDatabaseRead(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        If TempUserClass.Database IsNot Nothing Then
            ' CInt throws for non-numeric text. With no Try here, the exception leaves the method
            ' without any answer.
            TransData = TempUserClass.Database.Read(CInt(TransData))
        Else
            TransData = ""
        End If
        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))

    End Sub

    ''' <summary>
    ''' Advances the connection's open query to its next row. The answer is "1" when a row is
    ''' available, and "2" at the end, on failure, or when no database exists. A client calls this
    ''' before each ManagerDatabaseRead.
    ''' </summary>
    Public Sub ManagerDatabaseReadNext(ByVal ProcessInfo As ProcessInfoType)

        Dim TransactionCode As String
        Dim TransData As String
        Dim TempUserClass As Class_User
        Dim ResultValue As Int32

        TempUserClass = ProcessInfo.ProcessClass
        TransactionCode = Mid(ProcessInfo.ProcessBuffer, 3, 2)
        TransData = Crypt4.DecryptData(Mid(ProcessInfo.ProcessBuffer, 5))

        ResultValue = 1
        If TempUserClass.Database IsNot Nothing Then
            If TempUserClass.Database.ReadNext Then
                TransData = "1"
            Else
                TransData = "2"
            End If
        Else
            TransData = "2"
        End If
        TempUserClass.SendData(TransactionCode & ResultValue.ToString & Crypt4.EncryptData(TransData))

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal: it's becomes
    ''' it''s. It changes nothing else.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String

        Return Replace(Value, "'", "''")

    End Function

End Class
