' Runs one named command against SharePoint lists and files by dispatching on the command name and
' passing its bound arguments to the class's helper methods for attachments, uploads, downloads,
' versions, check-in and check-out, copies, folders, fields and list creation. CollectValues
' splits the request into a command name and raw argument blocks. BindValues then turns those
' blocks into a typed parameter list, checked against the expected types for that command. Most
' branches resolve the list with LoadListId before building a URL from the site URL, the list id
' and a file name. Results go into shared fields: _changeCount for writes, and a one-cell
' _versionTable with _rowCount and _columnCount for commands that return a value.
Imports System.IO
Imports Renlavex.SharePointConnector.Data

Partial Friend NotInheritable Class CamlBuilder : Implements IDisposable

    ''' <summary>
    ''' The command name and argument blocks both come from CollectValues. Each Case binds a fixed
    ''' argument shape and casts the values by position. Any name that matches no Case throws
    ''' UnresolvedSharepointCommand.
    ''' </summary>
    Private Sub ExecuteStoredProcedure(ByVal commandRequest As CommandRequest)
        ' This is declared at method scope but only the check-out branch uses it. When no date
        ' argument is given, it keeps the DateTime default value.
        Dim checkOutDate As DateTime
        ' The context records this instance as its owner and carries the command name. The
        ' download branch hands the context to the deferred download objects so they can reach
        ' back to it later.
        Dim context As New RequestContext()
        context.Owner = Me
        context.CommandName = String.Empty
        Dim commandBlocks As New List(Of Object)
        ' Select reads context.CommandName as it stands after this call, and commandBlocks holds
        ' the raw arguments that BindValues later types.
        CollectValues(commandRequest, context.CommandName, commandBlocks)
        Dim parameters As List(Of Object)
        ' The name is upper-cased before it is compared with each Case value, and several branches
        ' pass the same upper-cased name on to BindValues.
        Select Case context.CommandName.ToUpper()
            Case StringLookup.GetString(-1842994882)
                Dim url As String
                Dim itemId As Integer
                Dim fileName As String
                ' The array lists one expected-type entry per argument, in order, and the
                ' DirectCast calls below read the results at the same positions. The same lookup
                ' entry precedes every value later cast to String.
                parameters = BindValues(StringLookup.GetString(-1842994882), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996019), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996082)})
                ' Leading and trailing slashes are trimmed from every path argument so that
                ' joining with the lookup separator string does not double them. For example,
                ' "/Docs/" becomes "Docs".
                url = DirectCast(parameters(0), String).Trim("/"c)
                itemId = DirectCast(parameters(1), Integer)
                fileName = DirectCast(parameters(2), String).Trim("/"c)
                ' Nothing is passed here, so only the list lookup side of LoadListId matters and
                ' no list id is read back.
                LoadListId(url, Nothing)
                ' The content argument may be a byte array or a Stream, and the runtime type picks
                ' the overload. Anything that is not a Byte() is cast to Stream and fails on that
                ' cast if it is neither.
                If TypeOf parameters(3) Is Byte() Then
                    AddAttachmentBytes(url, itemId, fileName, DirectCast(parameters(3), Byte()))
                Else
                    AddAttachmentFromStream(url, itemId, fileName, DirectCast(parameters(3), Stream))
                End If
                ' A successful write reports one change. If a helper throws, the count is left as
                ' it was.
                _changeCount = 1
            Case StringLookup.GetString(-1842994905)
                Dim url As String
                Dim itemId As Integer
                Dim fileName As String
                Dim listId As String
                parameters = BindValues(StringLookup.GetString(-1842994905), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996019), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                itemId = DirectCast(parameters(1), Integer)
                fileName = DirectCast(parameters(2), String).Trim("/"c)
                listId = Nothing
                ' Trim on the next line runs on whatever LoadListId leaves in listId, so the
                ' branch depends on that call filling it.
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                ' The attachment address is built from the site URL, the list id, a second
                ' separator string, the item id and the file name. Here, unlike the upload and
                ' copy branches, the list id and file name are not URI-escaped.
                DeleteAttachment(url, itemId, SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & listId & StringLookup.GetString(-1842994932) & CStr(itemId) & StringLookup.GetString(-1842997707) & fileName)
                _changeCount = 1
            Case StringLookup.GetString(-1842994696)
                Dim url As String
                Dim itemId As Integer
                Dim includeContent As Boolean
                ' A fourth argument is optional. With more than three blocks, a fourth string is
                ' bound and passed, trimmed, to LoadAttachmentTable. Otherwise Nothing is passed
                ' in its place.
                If commandBlocks.Count > 3 Then
                    parameters = BindValues(StringLookup.GetString(-1842994696), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996019), StringLookup.GetString(-1842996053), StringLookup.GetString(-1842995981)})
                Else
                    parameters = BindValues(StringLookup.GetString(-1842994696), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996019), StringLookup.GetString(-1842996053)})
                End If
                url = DirectCast(parameters(0), String).Trim("/"c)
                itemId = DirectCast(parameters(1), Integer)
                includeContent = DirectCast(parameters(2), Boolean)
                LoadListId(url, Nothing)
                ' This branch sets no counters here, so the outcome is left to
                ' LoadAttachmentTable.
                LoadAttachmentTable(url, itemId, includeContent, If(commandBlocks.Count <= 3, Nothing, DirectCast(parameters(3), String).Trim("/"c)))
            Case StringLookup.GetString(-1842994717)
                Dim url As String
                Dim fileName As String
                Dim listId As String
                parameters = BindValues(StringLookup.GetString(-1842994717), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996082)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                ' The file name is escaped with Uri.EscapeUriString after trimming, and the list
                ' id is escaped where the URL is built, so spaces in either become %20 in the
                ' upload address.
                fileName = Uri.EscapeUriString(DirectCast(parameters(1), String).Trim("/"c))
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                If TypeOf parameters(2) Is Byte() Then
                    UploadBytes(SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & Uri.EscapeUriString(listId) & StringLookup.GetString(-1842997707) & fileName, DirectCast(parameters(2), Byte()))
                Else
                    UploadStream(SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & Uri.EscapeUriString(listId) & StringLookup.GetString(-1842997707) & fileName, DirectCast(parameters(2), Stream))
                End If
                _changeCount = 1
            ' Two command names share this branch. BindValues receives whichever upper-cased name
            ' actually arrived.
            Case StringLookup.GetString(-1842994730), StringLookup.GetString(-1842997715)
                Dim url As String
                ' The download state collects the list id and escaped file name. Its Download
                ' method later uses them to fetch the bytes.
                Dim downloadState As New RequestContext.DownloadState()
                downloadState.Context = context
                ' A third argument, a version number, is optional. With more than two blocks it is
                ' bound as a Double and a specific version is downloaded instead of the current
                ' file.
                If commandBlocks.Count > 2 Then
                    parameters = BindValues(context.CommandName.ToUpper(), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996044)})
                Else
                    parameters = BindValues(context.CommandName.ToUpper(), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                End If
                url = DirectCast(parameters(0), String).Trim("/"c)
                downloadState.FileName = Uri.EscapeUriString(DirectCast(parameters(1), String).Trim("/"c))
                downloadState.ListId = Nothing
                LoadListId(url, downloadState.ListId)
                downloadState.ListId = downloadState.ListId.Trim("/"c)
                ' The result table has a single column whose cell holds a Func(Of Byte()) delegate
                ' rather than bytes. No content is fetched in this method; the download runs only
                ' when a consumer invokes the delegate.
                _versionTable = New DataTable(StringLookup.GetString(-1842991591))
                _versionTable.Columns.Add(StringLookup.GetString(-1842994745), GetType(Func(Of Byte())))
                If commandBlocks.Count > 2 Then
                    Dim chunkedState As New RequestContext.DownloadState.ChunkedDownloadState()
                    chunkedState.State = downloadState
                    chunkedState.Context = context
                    ' The version splits into a whole major part and a one-digit minor part. For
                    ' 2.3, Floor gives major 2, and 0.3 rounded to two places times 10 gives minor
                    ' 3.
                    Dim version As Double = DirectCast(parameters(2), Double)
                    Dim majorVersion As Integer = Convert.ToInt32(Math.Floor(version))
                    Dim minorVersion As Double = Math.Round(version Mod 1, 2) * 10
                    ' Three cases are rejected: a major part below 1, a minor part that rounds up
                    ' to 10, and a minor part with more than one digit. So 0.5 fails on the major
                    ' part, 2.999 fails because Round(0.999, 2) × 10 is 10, and 2.35 fails because
                    ' 3.5 has a fractional part.
                    If majorVersion < 1 OrElse minorVersion >= 10 OrElse minorVersion Mod 1 > 0 Then
                        Throw SharepointConnectorException.UnresolvedSharepointCommand(String.Format(StringLookup.GetString(-1842994760), context.CommandName.ToUpper()))
                    End If
                    ' Each major version is worth 512 ids plus the minor digit, so version 2.3
                    ' becomes 2 × 512 + 3 = 1027.
                    chunkedState.VersionId = majorVersion * 512 + Convert.ToInt32(minorVersion)
                    _versionTable.Rows.Add(New Func(Of Byte())(AddressOf chunkedState.Download))
                Else
                    _versionTable.Rows.Add(New Func(Of Byte())(AddressOf downloadState.Download))
                End If
                ' The one-row, one-column shape is reported for the delegate cell, while
                ' _changeCount is left unchanged because nothing has been written.
                _rowCount = 1
                _columnCount = 1
            Case StringLookup.GetString(-1842993538)
                Dim url As String
                Dim fileName As String
                Dim listId As String
                parameters = BindValues(StringLookup.GetString(-1842993538), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                fileName = Uri.EscapeUriString(DirectCast(parameters(1), String).Trim("/"c))
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                ' This path is the URI-escaped list url joined to the escaped file name, without
                ' the site URL prefix that other branches use, and LoadListId still runs first.
                LoadVersions(Uri.EscapeUriString(url) & StringLookup.GetString(-1842997707) & fileName)
            Case StringLookup.GetString(-1842993560)
                Dim url As String
                Dim fileName As String
                Dim listId As String
                parameters = BindValues(StringLookup.GetString(-1842993560), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                fileName = Uri.EscapeUriString(DirectCast(parameters(1), String).Trim("/"c))
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                ' This uses the same relative url-plus-file path as the version listing branch
                ' above.
                RemoveAllVersions(Uri.EscapeUriString(url) & StringLookup.GetString(-1842997707) & fileName)
            ' Two command names share this code. They differ only in the Boolean passed to
            ' ChangeVersion, which is True when the name equals the second label.
            Case StringLookup.GetString(-1842993584), StringLookup.GetString(-1842993601)
                Dim url As String
                Dim fileName As String
                Dim versionLabel As String
                Dim listId As String
                parameters = BindValues(context.CommandName.ToUpper(), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996044)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                fileName = Uri.EscapeUriString(DirectCast(parameters(1), String).Trim("/"c))
                Dim version As Double = DirectCast(parameters(2), Double)
                Dim majorVersion As Integer = Convert.ToInt32(Math.Floor(version))
                Dim minorVersion As Double = Math.Round(version Mod 1, 2) * 10
                ' The same version checks as in the download branch apply here. For example, 1.5
                ' passes as major 1, minor 5, and 1.55 throws.
                If majorVersion < 1 OrElse minorVersion >= 10 OrElse minorVersion Mod 1 > 0 Then
                    Throw SharepointConnectorException.UnresolvedSharepointCommand(String.Format(StringLookup.GetString(-1842994760), context.CommandName.ToUpper()))
                End If
                ' The label is formatted from the validated major and minor parts. Unlike the
                ' download branch, no 512-based id is computed.
                versionLabel = String.Format(StringLookup.GetString(-1842993621), majorVersion, minorVersion)
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                ChangeVersion(Uri.EscapeUriString(url) & StringLookup.GetString(-1842997707) & fileName, versionLabel, context.CommandName.ToUpper() = StringLookup.GetString(-1842993601))
            Case StringLookup.GetString(-1842993639)
                Dim sourceUrl As String
                Dim sourceFileName As String
                Dim targetUrl As String
                Dim targetFileName As String
                Dim sourceListId As String
                Dim targetListId As String
                parameters = BindValues(StringLookup.GetString(-1842993639), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                sourceUrl = DirectCast(parameters(0), String).Trim("/"c)
                sourceFileName = Uri.EscapeUriString(DirectCast(parameters(1), String).Trim("/"c))
                targetUrl = DirectCast(parameters(2), String).Trim("/"c)
                targetFileName = Uri.EscapeUriString(DirectCast(parameters(3), String).Trim("/"c))
                sourceListId = Nothing
                targetListId = Nothing
                LoadListId(sourceUrl, sourceListId)
                sourceListId = sourceListId.Trim("/"c)
                ' When source and target urls are equal ignoring case, the source list id is
                ' reused and the second LoadListId call is skipped. Otherwise each list is
                ' resolved separately.
                If sourceUrl.ToLower() <> targetUrl.ToLower() Then
                    LoadListId(targetUrl, targetListId)
                    targetListId = targetListId.Trim("/"c)
                Else
                    targetListId = sourceListId
                End If
                ' Both addresses take the form site URL, separator, escaped list id, separator,
                ' escaped file name. The source goes first and the target second.
                PostWithHeader(SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & Uri.EscapeUriString(sourceListId) & StringLookup.GetString(-1842997707) & sourceFileName, SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & Uri.EscapeUriString(targetListId) & StringLookup.GetString(-1842997707) & targetFileName)
                _changeCount = 1
            Case StringLookup.GetString(-1842993646)
                Dim sourceUrl As String
                Dim sourceFileName As String
                Dim targetUrl As String
                Dim targetFileName As String
                Dim sourceListId As String
                Dim targetListId As String
                parameters = BindValues(StringLookup.GetString(-1842993646), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                sourceUrl = DirectCast(parameters(0), String).Trim("/"c)
                sourceFileName = Uri.EscapeUriString(DirectCast(parameters(1), String).Trim("/"c))
                targetUrl = DirectCast(parameters(2), String).Trim("/"c)
                targetFileName = Uri.EscapeUriString(DirectCast(parameters(3), String).Trim("/"c))
                sourceListId = Nothing
                targetListId = Nothing
                LoadListId(sourceUrl, sourceListId)
                sourceListId = sourceListId.Trim("/"c)
                ' This uses the same list reuse rule as the branch above. This branch differs only
                ' in sending the request through PostWithOverride instead of PostWithHeader.
                If sourceUrl.ToLower() <> targetUrl.ToLower() Then
                    LoadListId(targetUrl, targetListId)
                    targetListId = targetListId.Trim("/"c)
                Else
                    targetListId = sourceListId
                End If
                PostWithOverride(SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & Uri.EscapeUriString(sourceListId) & StringLookup.GetString(-1842997707) & sourceFileName, SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & Uri.EscapeUriString(targetListId) & StringLookup.GetString(-1842997707) & targetFileName)
                _changeCount = 1
            Case StringLookup.GetString(-1842993657)
                Dim url As String
                Dim sourceFileName As String
                Dim targetFileName As String
                Dim listId As String
                ' This takes one list url and two file names. Both addresses share the single
                ' resolved list id, so source and target stay in the same list.
                parameters = BindValues(StringLookup.GetString(-1842993657), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                sourceFileName = Uri.EscapeUriString(DirectCast(parameters(1), String).Trim("/"c))
                targetFileName = Uri.EscapeUriString(DirectCast(parameters(2), String).Trim("/"c))
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                PostWithHeader(SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & Uri.EscapeUriString(listId) & StringLookup.GetString(-1842997707) & sourceFileName, SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & Uri.EscapeUriString(listId) & StringLookup.GetString(-1842997707) & targetFileName)
                _changeCount = 1
            Case StringLookup.GetString(-1842993414)
                Dim url As String
                Dim name As String
                Dim listId As String
                parameters = BindValues(StringLookup.GetString(-1842993414), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                name = DirectCast(parameters(1), String).Trim("/"c)
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                ' The list id and name are joined to the site URL without URI escaping. The plain
                ' trimmed url is passed as the first argument.
                SetListProperty(url, SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & listId & StringLookup.GetString(-1842997707) & name)
            Case StringLookup.GetString(-1842993431)
                Dim url As String
                Dim name As String
                ' With exactly two blocks, only url and name are bound. Any other count binds a
                ' third Boolean, and a True there sends the call to EnsureFolderPath instead of
                ' UpdateListItem.
                If commandBlocks.Count = 2 Then
                    parameters = BindValues(StringLookup.GetString(-1842993431), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                Else
                    parameters = BindValues(StringLookup.GetString(-1842993431), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996053)})
                End If
                url = DirectCast(parameters(0), String).Trim("/"c)
                name = DirectCast(parameters(1), String).Trim("/"c)
                LoadListId(url, Nothing)
                ' parameters.Count is checked before reading index 2, so the two-argument form
                ' never touches a missing element and always ends in UpdateListItem with a Nothing
                ' value.
                If parameters.Count = 3 AndAlso DirectCast(parameters(2), Boolean) Then
                    EnsureFolderPath(url, name, Nothing)
                Else
                    UpdateListItem(url, name, Nothing)
                End If
            Case StringLookup.GetString(-1842993446)
                Dim url As String
                Dim name As String
                Dim value As String
                ' This branch is like the previous one with one more string value. Exactly three
                ' blocks bind three strings, and anything else adds a Boolean that picks
                ' EnsureFolderPath when True.
                If commandBlocks.Count = 3 Then
                    parameters = BindValues(StringLookup.GetString(-1842993446), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                Else
                    parameters = BindValues(StringLookup.GetString(-1842993446), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996053)})
                End If
                url = DirectCast(parameters(0), String).Trim("/"c)
                name = DirectCast(parameters(1), String).Trim("/"c)
                ' The value argument also has its slashes trimmed, so a value such as "/a/b/" is
                ' passed as "a/b".
                value = DirectCast(parameters(2), String).Trim("/"c)
                LoadListId(url, Nothing)
                If parameters.Count = 4 AndAlso DirectCast(parameters(3), Boolean) Then
                    EnsureFolderPath(url, name, value)
                Else
                    UpdateListItem(url, name, value)
                End If
            Case StringLookup.GetString(-1842993470)
                Dim url As String
                Dim fileName As String
                Dim checkOutToLocal As Boolean
                Dim listId As String
                Dim checkedOut As Boolean
                ' Up to three blocks bind url, file name and a Boolean. More blocks add a DateTime
                ' fourth argument that becomes checkOutDate.
                If commandBlocks.Count <= 3 Then
                    parameters = BindValues(StringLookup.GetString(-1842993470), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996053)})
                Else
                    parameters = BindValues(StringLookup.GetString(-1842993470), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996053), StringLookup.GetString(-1842996071)})
                End If
                url = DirectCast(parameters(0), String).Trim("/"c)
                fileName = DirectCast(parameters(1), String).Trim("/"c)
                checkOutToLocal = DirectCast(parameters(2), Boolean)
                If parameters.Count = 4 Then
                    checkOutDate = DirectCast(parameters(3), DateTime)
                End If
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                ' CheckOutFile's Boolean result is both returned to the caller through the result
                ' table and used to decide the change count.
                checkedOut = CheckOutFile(SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & listId & StringLookup.GetString(-1842997707) & fileName, checkOutToLocal, checkOutDate)
                _versionTable = New DataTable(StringLookup.GetString(-1842991591))
                _versionTable.Columns.Add(StringLookup.GetString(-1842993485), GetType(Boolean))
                _versionTable.Rows.Add(checkedOut)
                ' A failed check-out reports zero changes but still fills one row and column, so
                ' the caller always gets the Boolean back.
                _changeCount = If(checkedOut, 1, 0)
                _rowCount = 1
                _columnCount = 1
            Case StringLookup.GetString(-1842993506)
                Dim url As String
                Dim fileName As String
                Dim comment As String
                Dim checkInType As Integer
                Dim listId As String
                Dim checkedIn As Boolean
                parameters = BindValues(StringLookup.GetString(-1842993506), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996019)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                fileName = DirectCast(parameters(1), String).Trim("/"c)
                ' The comment text is kept as given, while the path arguments are slash-trimmed.
                comment = DirectCast(parameters(2), String)
                checkInType = DirectCast(parameters(3), Integer)
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                ' The integer check-in type goes through unchanged. The outcome is reported the
                ' same way as for check-out: a one-cell Boolean table, and a change count of 1
                ' only on success.
                checkedIn = CheckInFile(SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & listId & StringLookup.GetString(-1842997707) & fileName, comment, checkInType)
                _versionTable = New DataTable(StringLookup.GetString(-1842991591))
                _versionTable.Columns.Add(StringLookup.GetString(-1842993524), GetType(Boolean))
                _versionTable.Rows.Add(checkedIn)
                _changeCount = If(checkedIn, 1, 0)
                _rowCount = 1
                _columnCount = 1
            Case StringLookup.GetString(-1842993288)
                Dim url As String
                Dim fileName As String
                Dim listId As String
                Dim undone As Boolean
                parameters = BindValues(StringLookup.GetString(-1842993288), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                fileName = DirectCast(parameters(1), String).Trim("/"c)
                listId = Nothing
                LoadListId(url, listId)
                listId = listId.Trim("/"c)
                ' The Boolean from UndoCheckOut is reported in the same one-cell pattern as
                ' check-out and check-in.
                undone = UndoCheckOut(SiteUrlProvider.GetSiteUrl() & StringLookup.GetString(-1842997707) & listId & StringLookup.GetString(-1842997707) & fileName)
                _versionTable = New DataTable(StringLookup.GetString(-1842991591))
                _versionTable.Columns.Add(StringLookup.GetString(-1842993307), GetType(Boolean))
                _versionTable.Rows.Add(undone)
                _changeCount = If(undone, 1, 0)
                _rowCount = 1
                _columnCount = 1
            Case StringLookup.GetString(-1842993332)
                Dim url As String
                Dim fieldNames As String
                parameters = BindValues(StringLookup.GetString(-1842993332), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                fieldNames = DirectCast(parameters(1), String)
                ' The field list is split on commas without trimming. "Title, Body" becomes
                ' "Title" and " Body", with the leading space kept, and an empty string yields one
                ' empty name.
                SetFieldFlags(url, True, fieldNames.Split(","c))
            Case StringLookup.GetString(-1842993351)
                Dim url As String
                Dim fieldNames As String
                parameters = BindValues(StringLookup.GetString(-1842993351), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                fieldNames = DirectCast(parameters(1), String)
                ' This is identical to the previous branch except that False is passed as the flag
                ' to SetFieldFlags.
                SetFieldFlags(url, False, fieldNames.Split(","c))
            Case StringLookup.GetString(-1842993365)
                Dim url As String
                Dim listName As String
                Dim description As String
                Dim templateId As Guid
                ' Up to three blocks bind url, name and description. More blocks add a Guid, but
                ' it is read into templateId only when there are exactly four blocks, and
                ' otherwise Guid.Empty is passed.
                If commandBlocks.Count <= 3 Then
                    parameters = BindValues(StringLookup.GetString(-1842993365), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981)})
                Else
                    parameters = BindValues(StringLookup.GetString(-1842993365), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995981), StringLookup.GetString(-1842995970)})
                End If
                url = DirectCast(parameters(0), String).Trim("/"c)
                ' List name and description are passed untrimmed. Only the url loses its slashes.
                listName = DirectCast(parameters(1), String)
                description = DirectCast(parameters(2), String)
                templateId = Guid.Empty
                If commandBlocks.Count = 4 Then
                    templateId = DirectCast(parameters(3), Guid)
                End If
                CreateList(url, listName, description, templateId)
            Case StringLookup.GetString(-1842993394)
                Dim url As String
                Dim itemId As Integer
                Dim fieldNames As String
                parameters = BindValues(StringLookup.GetString(-1842993394), commandBlocks, New String() {StringLookup.GetString(-1842995981), StringLookup.GetString(-1842996019), StringLookup.GetString(-1842995981)})
                url = DirectCast(parameters(0), String).Trim("/"c)
                itemId = DirectCast(parameters(1), Integer)
                fieldNames = DirectCast(parameters(2), String)
                ' LoadListId is called with Nothing here, so only its lookup side applies. This
                ' LoadVersions overload takes the item id and the comma-split field names, with no
                ' trimming of spaces.
                LoadListId(url, Nothing)
                LoadVersions(url, itemId, fieldNames.Split(","c))
            Case Else
                ' Unknown names reach this point, and the error message is built from the command
                ' name as received rather than upper-cased.
                Throw SharepointConnectorException.UnresolvedSharepointCommand(String.Format(StringLookup.GetString(-1842993162), context.CommandName))
        End Select
    End Sub

End Class
