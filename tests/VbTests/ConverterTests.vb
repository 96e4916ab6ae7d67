Imports System.Globalization
Imports System.Threading
Imports Renlavex.SharePointConnector
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion
Imports Xunit

''' <summary>
''' Values on their way to SharePoint, through the converters the connector picks by field type.
''' </summary>
Public Class ConverterTests

    <Fact>
    Public Sub WrittenValuesAreCheckedAndFormatted()
        Dim choices As New DataTable()
        choices.Columns.Add(GeneralColumns.Id, GetType(String))
        choices.Columns.Add(GeneralColumns.Name, GetType(String))
        Dim colours As DataRow = choices.Rows.Add("red,green", "Colours")
        Dim multiChoice As SharePointTypeConverter = SharePointTypeConverter.GetConverter("MultiChoice")

        ' An entry must be a whole item of the field's choices; an allowed one goes on to the
        ' field markup, which needs a hidden string.
        Assert.Throws(Of SharepointConnectorException)(Function() multiChoice.ConvertToSharePoint(colours, New String() {"blue"}, "Colour", False))
        Assert.Throws(Of SharepointConnectorException)(Function() multiChoice.ConvertToSharePoint(colours, New String() {"re"}, "Colour", False))
        Assert.Equal("Hidden string -1842995981 is not available.", Assert.Throws(Of NotSupportedException)(Function() multiChoice.ConvertToSharePoint(colours, New String() {"Green"}, "Colour", False)).Message)

        ' Dates are written day first with slashes whatever the culture.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Assert.Equal("15/12/2026", SharePointTypeConverter.GetConverter("DateTime").ConvertToSharePoint(Nothing, New DateTime(2026, 12, 15, 9, 30, 0), "due_date", False).Value)
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

End Class
