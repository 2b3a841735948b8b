' Client proxy for the dealing SOAP service, plus the data classes its replies are read into. Each
' operation has a blocking method that passes the operation name and an argument array to Invoke,
' and a Begin/End pair built on BeginInvoke and EndInvoke. Every method returns element 0 of the
' result array, cast to the declared type. The constructor sets a default endpoint, and Action and
' Recognizer replace Url from the registry before calling. The data classes are plain public
' fields that XmlSerializer maps to elements in the service namespace.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LorbeVo
    
    ''' <summary>
    ''' DebuggerStepThrough keeps the debugger from stepping into these methods. The binding
    ''' attribute names the SOAP binding and namespace the methods belong to.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DealingSoap", [Namespace]:="http://lorbevo.com/webservices/dealing/")>  _
    Public Class Dealing
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' This endpoint is used only when no WebServiceURL registry value overrides it.
            Me.Url = "http://localhost/LorbeVo/Dealing.asmx"
        End Sub
        
        ''' <summary>
        ''' The attribute sets the SOAPAction header and the namespaces, and chooses literal,
        ''' wrapped encoding, in which the arguments are sent as child elements of an element named
        ''' after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://lorbevo.com/webservices/dealing/GetProceeds", RequestNamespace:="http://lorbevo.com/webservices/dealing/", ResponseNamespace:="http://lorbevo.com/webservices/dealing/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProceeds(ByVal dtStart As Date, ByVal dtEnd As Date) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> Proceed()
            ' Arguments are serialized in array order, so the order must stay the same as the
            ' parameter list.
            Dim results() As Object = Me.Invoke("GetProceeds", New Object() {dtStart, dtEnd})
            ' Element 0 of the result array holds the return value.
            Return CType(results(0),Proceed())
        End Function
        
        ''' <summary>
        ''' This returns at once. The callback fires when the reply arrives, and EndGetProceeds must
        ''' then be called with the returned IAsyncResult to get the array or the exception.
        ''' </summary>
        Public Function BeginGetProceeds(ByVal dtStart As Date, ByVal dtEnd As Date, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetProceeds", New Object() {dtStart, dtEnd}, callback, asyncState)
        End Function
        
        Public Function EndGetProceeds(ByVal asyncResult As System.IAsyncResult) As Proceed()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Proceed())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://lorbevo.com/webservices/dealing/GetProceedsByCategory", RequestNamespace:="http://lorbevo.com/webservices/dealing/", ResponseNamespace:="http://lorbevo.com/webservices/dealing/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProceedsByCategory(ByVal dtStart As Date, ByVal dtEnd As Date, ByVal strCategory As String) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> Proceed()
            Dim results() As Object = Me.Invoke("GetProceedsByCategory", New Object() {dtStart, dtEnd, strCategory})
            Return CType(results(0),Proceed())
        End Function
        
        Public Function BeginGetProceedsByCategory(ByVal dtStart As Date, ByVal dtEnd As Date, ByVal strCategory As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetProceedsByCategory", New Object() {dtStart, dtEnd, strCategory}, callback, asyncState)
        End Function
        
        Public Function EndGetProceedsByCategory(ByVal asyncResult As System.IAsyncResult) As Proceed()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Proceed())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://lorbevo.com/webservices/dealing/GetProduct", RequestNamespace:="http://lorbevo.com/webservices/dealing/", ResponseNamespace:="http://lorbevo.com/webservices/dealing/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProduct(ByVal strProductName As String) As Product
            Dim results() As Object = Me.Invoke("GetProduct", New Object() {strProductName})
            Return CType(results(0),Product)
        End Function
        
        Public Function BeginGetProduct(ByVal strProductName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetProduct", New Object() {strProductName}, callback, asyncState)
        End Function
        
        Public Function EndGetProduct(ByVal asyncResult As System.IAsyncResult) As Product
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Product)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://lorbevo.com/webservices/dealing/GetShops", RequestNamespace:="http://lorbevo.com/webservices/dealing/", ResponseNamespace:="http://lorbevo.com/webservices/dealing/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetShops() As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> Shop()
            ' New Object(-1) {} is an empty array (upper bound -1, zero elements), because
            ' GetShops takes no arguments.
            Dim results() As Object = Me.Invoke("GetShops", New Object(-1) {})
            Return CType(results(0),Shop())
        End Function
        
        Public Function BeginGetShops(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetShops", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetShops(ByVal asyncResult As System.IAsyncResult) As Shop()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Shop())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://lorbevo.com/webservices/dealing/SetOrder", RequestNamespace:="http://lorbevo.com/webservices/dealing/", ResponseNamespace:="http://lorbevo.com/webservices/dealing/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetOrder(ByVal intShopId As Integer, ByVal strPersonName As String, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByVal orderItems() As OrderItem, ByVal dtDate As Date) As Decimal
            Dim results() As Object = Me.Invoke("SetOrder", New Object() {intShopId, strPersonName, orderItems, dtDate})
            Return CType(results(0),Decimal)
        End Function
        
        Public Function BeginSetOrder(ByVal intShopId As Integer, ByVal strPersonName As String, ByVal orderItems() As OrderItem, ByVal dtDate As Date, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetOrder", New Object() {intShopId, strPersonName, orderItems, dtDate}, callback, asyncState)
        End Function
        
        Public Function EndSetOrder(ByVal asyncResult As System.IAsyncResult) As Decimal
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Decimal)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://lorbevo.com/webservices/dealing/GetMakers", RequestNamespace:="http://lorbevo.com/webservices/dealing/", ResponseNamespace:="http://lorbevo.com/webservices/dealing/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMakers() As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> Maker()
            Dim results() As Object = Me.Invoke("GetMakers", New Object(-1) {})
            Return CType(results(0),Maker())
        End Function
        
        Public Function BeginGetMakers(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMakers", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetMakers(ByVal asyncResult As System.IAsyncResult) As Maker()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Maker())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://lorbevo.com/webservices/dealing/GetMaker", RequestNamespace:="http://lorbevo.com/webservices/dealing/", ResponseNamespace:="http://lorbevo.com/webservices/dealing/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMaker(ByVal intId As Integer) As Maker
            Dim results() As Object = Me.Invoke("GetMaker", New Object() {intId})
            Return CType(results(0),Maker)
        End Function
        
        Public Function BeginGetMaker(ByVal intId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMaker", New Object() {intId}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' This must receive the IAsyncResult returned by BeginGetMaker.
        ''' </summary>
        Public Function EndGetMaker(ByVal asyncResult As System.IAsyncResult) As Maker
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Maker)
        End Function
    End Class
    
    ''' <summary>
    ''' XmlSerializer fills these fields from the elements of a GetProceeds reply. A field missing
    ''' from the reply keeps its default: Nothing for strings, and zero or the minimum date for
    ''' value types.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://lorbevo.com/webservices/dealing/")>  _
    Public Class Proceed
        
        Public Age As String
        
        Public Sex As String
        
        Public Category As String
        
        Public Section As String
        
        Public Group As String
        
        Public City As String
        
        ''' <summary>
        ''' AtDate, like Year and Month below, comes from the reply as it is; nothing here checks
        ''' that they agree.
        ''' </summary>
        Public AtDate As Date
        
        Public Sales As Decimal
        
        Public Count As Double
        
        Public ProductName As String
        
        Public Year As Short
        
        Public Month As Short
    End Class
    
    ''' <summary>
    ''' Action and Recognizer both work with this record.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://lorbevo.com/webservices/dealing/")>  _
    Public Class Maker
        
        ''' <summary>
        ''' Recognizer uses this as its Hashtable key and writes it into each property bag.
        ''' </summary>
        Public Id As Integer
        
        ''' <summary>
        ''' Recognizer searches document text for this name, and Action shows it and uses it in the
        ''' appointment subject.
        ''' </summary>
        Public Name As String
        
        ''' <summary>
        ''' Action checks this with GetHomepageUri before opening it.
        ''' </summary>
        Public Url As String
        
        Public ContactName As String
        
        Public Address As String
        
        Public Phone As String
        
        Public Fax As String
        
        ''' <summary>
        ''' Action copies this into the To field of the new mail.
        ''' </summary>
        Public MailAddress As String
    End Class
    
    ''' <summary>
    ''' This is sent inside the orderItems array of SetOrder.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://lorbevo.com/webservices/dealing/")>  _
    Public Class OrderItem
        
        Public Id As Integer
        
        Public Count As Integer
    End Class
    
    ''' <summary>
    ''' GetShops returns these records.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://lorbevo.com/webservices/dealing/")>  _
    Public Class Shop
        
        Public Id As Integer
        
        Public TypeInf As String
        
        Public Name As String
        
        Public Number As Double
        
        Public Address As String
        
        Public PostalCode As String
        
        Public Area As String
        
        Public Phone As String
        
        Public Fax As String
        
        Public ManagerName As String
        
        Public HasAtm As Boolean
    End Class
    
    ''' <summary>
    ''' GetProduct returns this record.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://lorbevo.com/webservices/dealing/")>  _
    Public Class Product
        
        Public Name As String
        
        Public Section As String
        
        Public Category As String
        
        Public SubCategory As String
        
        Public BrandName As String
        
        Public RetailPrice As Decimal
        
        Public ClassId As Integer
        
        Public Id As Integer
        
        Public Number As Double
        
        Public RecycledPack As Boolean
        
        Public LowFat As Boolean
        
        Public CountPerCase As Short
        
        Public CaseCountPerPalette As Short
        
        Public Width As Single
        
        Public Height As Single
        
        Public Depth As Single
        
        Public Weight As Single
        
        Public NetWeight As Single
        
        ''' <summary>
        ''' This holds the maker as a name only, not as a Maker id.
        ''' </summary>
        Public MakerName As String
    End Class
End Namespace
