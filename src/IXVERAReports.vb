' Client proxy for the report XML web service, as a web reference gives it: the service's
' TimeSeriesReport web method (SOAP 1.1, document/literal) with its Authenticate SOAP header.

Namespace IXVERAReports

    ''' <summary>
    ''' The SOAPAction, request and response namespaces on TimeSeriesReport below all use this same
    ''' namespace.
    ''' </summary>
    <WebServiceBinding(Name:="ReportsWSSoap", [Namespace]:="http://miralix.ws/services/crosstabs")> _
    Public Class ReportsWS
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Set this before calling TimeSeriesReport: the SoapHeader attribute on that method sends
        ''' its ServerName, UserName and Password as the Authenticate header of each call.
        ''' </summary>
        Public AuthenticateValue As Authenticate

        Public Sub New()
            MyBase.New()
            ' Callers can point Url at another endpoint before the first call.
            Me.Url = "http://localhost:8731/ReportsWS.asmx"
        End Sub

        <SoapHeader("AuthenticateValue"), _
         SoapDocumentMethod("http://miralix.ws/services/crosstabs/TimeSeriesReport", _
            RequestNamespace:="http://miralix.ws/services/crosstabs", _
            ResponseNamespace:="http://miralix.ws/services/crosstabs", _
            Use:=System.Web.Services.Description.SoapBindingUse.Literal, _
            ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function TimeSeriesReport(ByVal RequestDoc As String) As String
            ' Invoke sends RequestDoc wrapped in a TimeSeriesReport element and returns the
            ' response parts in order, so element 0 is the TimeSeriesReportResult string; a SOAP
            ' fault is raised as a SoapException instead.
            Dim results() As Object = Me.Invoke("TimeSeriesReport", New Object() {RequestDoc})
            Return CType(results(0), String)
        End Function

    End Class

    <XmlRoot([Namespace]:="http://miralix.ws/services/crosstabs", IsNullable:=False)> _
    Public Class Authenticate
        Inherits SoapHeader

        Public ServerName As String
        Public UserName As String
        Public Password As String

    End Class

End Namespace
