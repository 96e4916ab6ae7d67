Namespace Data
''' <summary>
''' Specifies the management object data type of a SharePoint list field.
''' </summary>
Public Enum SharePointDbType
    ''' <summary>
    ''' Represents a globally unique identifier (GUID). A variable of this data type can be assigned to a System.String data type.
    ''' </summary>
    [Guid]
    ''' <summary>
    ''' Represents a text string. A variable of this data type can be assigned to a System.String data type.
    ''' </summary>
    Text
    ''' <summary>
    ''' Represents a Boolean value. A variable of this data type can be assigned to a System.Boolean data type.
    ''' </summary>
    [Boolean]
    ''' <summary>
    ''' Represents a DateTime value. A variable of this data type can be assigned to a System.DateTime or System.String data type.
    ''' </summary>
    [DateTime]
    ''' <summary>
    ''' Represents an 8-bit unsigned integer with values between 0 and 255, inclusive. A variable of this data type can be assigned to a number of numeric data types, including System.Byte, System.Int16, System.Int32, System.Int64, System.SByte, System.UInt16, System.UInt32, or System.UInt64.
    ''' </summary>
    Integer_UByte
    ''' <summary>
    ''' Represents a 16-bit unsigned integer with values between 0 and 65535, inclusive. A variable of this data type can be assigned to a number of numeric, including System.Byte, Int32, Int64, SByte, UInt16, UInt32, and UInt64 data types.
    ''' </summary>
    Integer_UInt16
    ''' <summary>
    ''' Represents a 32-bit unsigned integer with values between 0 and 4294967295, inclusive. A variable of this data type can be assigned to a number of numeric data types, including System.Byte, System.Int32, System.Int64, System.SByte, System.UInt16, System.UInt32, or System.UInt64.
    ''' </summary>
    Integer_UInt32
    ''' <summary>
    ''' Represents a 64-bit unsigned integer with values between 0 and 18446744073709551615, inclusive. A variable of this data type can be assigned to any number of numeric data types, including System.Byte, System.Int64, System.SByte, System.UInt16, System.UInt32, or System.UInt64.
    ''' </summary>
    Integer_UInt64
    ''' <summary>
    ''' A signed, 1-byte integer with values ranging from -128 to 127 as well as the numbers -128 to 127.
    ''' </summary>
    Integer_SByte
    ''' <summary>
    ''' A 2-byte signed integer with values ranging from -32768 to 32767 as well as the numbers -32768 to 32767.
    ''' </summary>
    Integer_Int16
    ''' <summary>
    ''' A signed 4-byte Integer ranging from -2147483648 to 2147483647 as well as the numbers -2147483648 to 2147483647.
    ''' </summary>
    Integer_Int32
    ''' <summary>
    ''' An 8-byte signed integer ranging from -9223372036854775808 to 9223372036854775807 as well as the numbers -9223372036854775808 to 9223372036854775807.
    ''' </summary>
    Integer_Int64
    ''' <summary>
    ''' Represents a single-precision (4-byte) floating point number. A variable of this data type can be assigned to a System.Single, System.Double, or System.Decimal data type.
    ''' </summary>
    Number_Single
    ''' <summary>
    ''' Represents a double-precision (8-byte) floating point number. A variable of this data type can be assigned to a System.Double data type.
    ''' </summary>
    Number_Double
    ''' <summary>
    ''' Represents a decimal number. A variable of this data type can be assigned to a System.Decimal data type.
    ''' </summary>
    Number_Decimal
    ''' <summary>
    ''' Represents a binary array. A variable of this type can be assigned to a System.Byte() data type.
    ''' </summary>
    [Binary]
    ''' <summary>
    ''' Represents an object. A variable of this data type can be assigned to a System.Object data type.
    ''' </summary>
    [Object]
End Enum
End Namespace
