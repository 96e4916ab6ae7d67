Namespace Data.TypeConversion
''' <summary>
''' Represents the method that will handle the ConverterResolve event.
''' </summary>
Public Delegate Sub ConverterResolveHandler(ByVal args As ConverterResolveEventArgs, ByRef converter As SharePointTypeConverter)
End Namespace
