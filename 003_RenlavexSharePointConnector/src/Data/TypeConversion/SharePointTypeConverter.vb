Imports System.Runtime.CompilerServices

Namespace Data.TypeConversion

    ''' <summary>
    ''' Each type name maps to one cached instance that every caller shares. Any state an instance
    ''' keeps is therefore shared by all fields of that type name.
    ''' </summary>
    Public MustInherit Class SharePointTypeConverter

        ''' <summary>
        ''' Occurs when [hosting] asks to resolve a converter for a known SharePoint type
        ''' </summary>
        ''' <remarks>This is used to turn a SharePoint type into a known connector converter, so a proper implementation of
        ''' <see cref="SharePointTypeConverter"/> will be returned.
        ''' If your handler returns a valid new converter, it will be cached. If no handler returns a converter, the connector
        ''' will assume standard implementation.</remarks>
        ''' <example>
        ''' AddHandler SharePointTypeConverter.ConverterResolve, AddressOf MyResolver
        ''' </example>
        Public Shared Event ConverterResolve As ConverterResolveHandler

        ''' <summary>
        ''' Keyed by exact type name with the default ordinal, case-sensitive comparer. Every read
        ''' and write locks on its SyncRoot. Entries are replaced, never removed.
        ''' </summary>
        Private Shared s_Converters As New Dictionary(Of String, SharePointTypeConverter)()

        Public MustOverride Function CanConvertFromSystemType(ByVal sourceType As Type) As Boolean

        Public MustOverride Function ConvertFromSystemType(ByVal value As Object) As Object

        Public MustOverride Function ConvertFromSharePoint(ByVal value As String) As Object

        Public Overridable Function ConvertFromDbFunction(ByVal expression As String) As Object
            ' Callers should test CanConvertFromDbFunction first. Unless a subclass overrides
            ' both, that returns False and this throws.
            Throw New NotImplementedException(String.Format("Converter {0} can not create a value from a database function.", Me.GetType().Name))
        End Function

        Public Overridable Function CanConvertFromDbFunction(ByVal expression As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' The base ignores the connection. Override this only when conversion needs it.
        ''' </summary>
        Friend Overridable Function ConvertFromSharePointInContext(ByVal value As String, ByVal connection As SharePointConnection2) As Object
            Return ConvertFromSharePoint(value)
        End Function

        Public MustOverride Function ConvertToSharePoint(ByVal schemaRow As DataRow, ByVal value As Object, ByVal fieldName As String, ByVal strictMode As Boolean) As SharePointCAMLField

        Public MustOverride Function GetConversionType() As Type

        Public MustOverride Sub SetDSInfo (ByVal dsTable As DataTable)

        Public MustOverride Function GetSharePointDbType() As SharePointDbType

        ''' <summary>
        ''' Gets a converter for a Share Point type
        ''' </summary>
        ''' <param name="sharePointTypeName">Name of the type</param>
        ''' <returns>A converter for that Share Point data type</returns>
        ''' <remarks>Share Point converters are registered vs. the Name of the field, not with the underlying type. Connector registers
        ''' standard ones with the out-of-the-box Share Point types exposed on the UI, but you can inherit from the provided types to
        ''' easily add your own. When requesting a conversion, connector passes the field type, so the one matching that type will be
        ''' assigned. Note this assignation is on the schema function, not during data reading, so we don't lose performance.
        ''' If a converter is not found, connector will default to <see cref="TextConverter"/>.
        ''' In this scheme, <see cref="GetConverter"/> and <see cref="ConverterResolve"/> will be used in a chain of responsibility
        ''' to find the appropiate converter for our data.</remarks>
        Public Shared Function GetConverter(ByVal sharePointTypeName As String) As SharePointTypeConverter
            Dim foundConverter As SharePointTypeConverter

            ' Cache first, so resolvers and the built-in table run once per type name. A null name
            ' throws ArgumentNullException from the dictionary.
            foundConverter = FetchCachedConverter(sharePointTypeName)
            If foundConverter IsNot Nothing Then
                Return foundConverter
            End If

            ' Resolvers are asked only on a cache miss. A resolver added after a name was cached
            ' is never asked for that name.
            OnConverterResolve(New ConverterResolveEventArgs(sharePointTypeName), foundConverter)

            ' A resolver's converter is cached and takes precedence over the built-in table below.
            If foundConverter IsNot Nothing Then
                CacheConverter(sharePointTypeName, foundConverter)
                Return foundConverter
            End If

            ' Names must match exactly, including case. Anything not listed falls to Case Else.
            Select Case sharePointTypeName
                Case "Guid": foundConverter = New GuidTypeConverter()
                Case "Text", "Choice", "Message", "File", "Other", "Locale", "Thumbnail", "WorkflowStatus": foundConverter = New TextConverter()
                Case "Note", "NoteHtml": foundConverter = New NullableTextConverter()
                Case "Attachments": foundConverter = New SharePointFieldConverter()
                Case "Integer", "Counter", "WorkflowEventType": foundConverter = New IntTypeConverter()
                Case "User", "UserID": foundConverter = New UserIdConverter()
                Case "Number", "Currency": foundConverter = New DoubleTypeConverter()
                Case "Boolean", "Bit", "AllDayEvent", "Recurrence", "CrossProjectLink": foundConverter = New BooleanTypeConverter()
                Case "DateTime", "DateOnly", "Date": foundConverter = New DateTimeTypeConverter()
                Case "Binary": foundConverter = New ByteArrayTypeConverter()
                Case "LookupMulti", "UserMulti": foundConverter = New IntArrayTypeConverter()
                Case "MultiChoice": foundConverter = New StringArrayConverter()
                Case "Calculated": foundConverter = New ObjectTypeConverter()
                Case "Link": foundConverter = New UrlFieldConverter()
                Case "Computed", "ContentTypeId": foundConverter = New StringTypeConverter()
                Case "Lookup", "LookupSingle": foundConverter = New LookupFieldConverter()
                Case "MultiChoiceFill-In", "GridChoice": foundConverter = New MultiValueFirstConverter()
                Case "MultiValue", "MultiValueText": foundConverter = New MultiValueJoinConverter()

                Case Else:
                    '' Used by extensions to create child fields
                    If sharePointTypeName.IndexOf("_"c) > 0 Then
                        ' Only the second segment is used: "a_b_c" resolves as "b". The recursion
                        ' caches "b", and the same instance is then cached under the full name
                        ' too.
                        foundConverter = SharePointTypeConverter.GetConverter(sharePointTypeName.Split("_"c)(1))

                    Else
                        foundConverter = New TextConverter()
                    End If

            End Select

            ' Two callers that miss at the same time can each build a converter. The later write
            ' replaces the earlier one in the cache.
            CacheConverter(sharePointTypeName, foundConverter)

            Return foundConverter

        End Function

        ''' <summary>
        ''' Asks the registered resolvers for a converter, stopping at the first one that returns it
        ''' </summary>
        ''' <param name="e">The resolve arguments</param>
        ''' <param name="converter">The converter found, if any</param>
        <MethodImpl(MethodImplOptions.Synchronized)>
        Private Shared Sub OnConverterResolve(ByVal e As ConverterResolveEventArgs, ByRef converter As SharePointTypeConverter)
            ' The backing delegate is Nothing when no handler is attached.
            If ConverterResolveEvent IsNot Nothing Then
                Dim handler As ConverterResolveHandler
                Dim index As Integer
                ' The list is taken once, so handlers added or removed during the loop do not
                ' change this pass.
                Dim handlers As [Delegate]() = ConverterResolveEvent.GetInvocationList()
                For index = 0 To handlers.Length - 1
                    handler = CType(handlers(index), ConverterResolveHandler)
                    handler.Invoke(e, converter)
                    ' Handlers after the first one that leaves a converter set are never called.
                    If converter IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adds a converter to the converter cache
        ''' </summary>
        ''' <param name="sharePointTypeName">The Share Point type name for which it will be available</param>
        ''' <param name="converter">The converter</param>
        Private Shared Sub CacheConverter(ByVal sharePointTypeName As String, ByVal converter As SharePointTypeConverter)

            ' Dictionary does not support a write running alongside reads. Reads and writes take
            ' the same lock.
            SyncLock CType(s_Converters, ICollection).SyncRoot
                s_Converters(sharePointTypeName) = converter
            End SyncLock

        End Sub

        ''' <summary>
        ''' Gets a converter from the converter cache
        ''' </summary>
        ''' <param name="sharePointTypeName">The Share Point type name</param>
        ''' <returns>A converter from cache if found, else nothing.</returns>
        Private Shared Function FetchCachedConverter(ByVal sharePointTypeName As String) As SharePointTypeConverter

            SyncLock CType(s_Converters, ICollection).SyncRoot

                Dim foundOnCache As SharePointTypeConverter = Nothing

                If s_Converters.TryGetValue(sharePointTypeName, foundOnCache) Then
                    Return foundOnCache
                End If

                Return Nothing
            End SyncLock

        End Function

    End Class

End Namespace
