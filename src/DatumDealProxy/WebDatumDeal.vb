' SOAP 客户端代理：由 Mono 的 wsdl 工具（wsdl -language:VB -namespace:DatumDealProxy <url>?wsdl）生成，
' 只留 DatumBusin 调用的 Web 方法；参数用本库的 Enums，委托与 CompletedEventArgs 见 DatumAccess.vb、Reference.vb。
Namespace DatumDealProxy
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "0.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebDatumDealSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WebDatumDeal
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        ''' <summary>
        ''' Each of these fields holds the completion callback for one operation's asynchronous
        ''' call. It stays Nothing until the first XxxAsync call of that operation on this instance
        ''' creates it, and every later call reuses the same delegate.
        ''' </summary>
        Private ServerOperOperationCompleted As System.Threading.SendOrPostCallback
        Private ServerParaOperationCompleted As System.Threading.SendOrPostCallback
        Private GetDataSetOperationCompleted As System.Threading.SendOrPostCallback
        Private GetXmDataSetOperationCompleted As System.Threading.SendOrPostCallback
        Private DatumAccess_dsOperationCompleted As System.Threading.SendOrPostCallback
        Private DatumAccessOperationCompleted As System.Threading.SendOrPostCallback
        Private GetWj1DataSetOperationCompleted As System.Threading.SendOrPostCallback
        Private GetWj1TableOperationCompleted As System.Threading.SendOrPostCallback
        Private GetHbjsCountOperationCompleted As System.Threading.SendOrPostCallback
        Private DatumOperateOperationCompleted As System.Threading.SendOrPostCallback
        Private DatumOpera2OperationCompleted As System.Threading.SendOrPostCallback
        Private DatumOpera3OperationCompleted As System.Threading.SendOrPostCallback
        Private DatumParaExecuteOperationCompleted As System.Threading.SendOrPostCallback
        Private DatumFjToFjOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' No default endpoint is set anywhere in the class, so cUrl is the only address the
        ''' instance gets; every Invoke and InvokeAsync posts to it until Url is reassigned.
        ''' </summary>
        Public Sub New(ByVal cUrl As String)
            MyBase.New
            Me.Url = cUrl
        End Sub
        ''' <summary>
        ''' Each event is raised only by its own OnXxxOperationCompleted handler, after the matching
        ''' XxxAsync call finishes. If no handler is attached when the reply arrives, the reply is
        ''' dropped and nothing else reports it, so attach the handler before starting the call.
        ''' </summary>
        Public Event ServerOperCompleted As ServerOperCompletedEventHandler
        Public Event ServerParaCompleted As ServerParaCompletedEventHandler
        Public Event GetDataSetCompleted As GetDataSetCompletedEventHandler
        Public Event GetXmDataSetCompleted As GetXmDataSetCompletedEventHandler
        Public Event DatumAccess_dsCompleted As DatumAccess_dsCompletedEventHandler
        Public Event DatumAccessCompleted As DatumAccessCompletedEventHandler
        Public Event GetWj1DataSetCompleted As GetWj1DataSetCompletedEventHandler
        Public Event GetWj1TableCompleted As GetWj1TableCompletedEventHandler
        Public Event GetHbjsCountCompleted As GetHbjsCountCompletedEventHandler
        Public Event DatumOperateCompleted As DatumOperateCompletedEventHandler
        Public Event DatumOpera2Completed As DatumOpera2CompletedEventHandler
        Public Event DatumOpera3Completed As DatumOpera3CompletedEventHandler
        Public Event DatumParaExecuteCompleted As DatumParaExecuteCompletedEventHandler
        Public Event DatumFjToFjCompleted As DatumFjToFjCompletedEventHandler

        ''' <summary>
        ''' With document/literal and wrapped style, the request body is one element named after the
        ''' method in the tempuri.org namespace, with one child element per parameter. Each child is
        ''' named after its parameter, so renaming a parameter here changes the XML the server
        ''' receives. The first argument is the SOAPAction header value sent with the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ServerOper", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerOper(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrPara() As String, ByVal nServOper As Integer) As Integer
            ' Invoke finds this method's serialization metadata by the string "ServerOper", so the
            ' string must match the method name exactly. The object array is matched to the
            ' parameters by position. The call blocks until the response arrives, and a SOAP fault
            ' surfaces as an exception instead of a return value.
            Dim results() As Object = Me.Invoke("ServerOper", New Object() {cXxkMm, cConnPara_jh, arrPara, nServOper})
            ' Index 0 of the results array is the return value; later indexes would hold out or
            ' ByRef parameters, and this method has none.
            Return CType(results(0),Integer)
        End Function
        ''' <summary>
        ''' Passes Nothing as userState, so the completed event cannot tell this call apart from
        ''' other calls started the same way.
        ''' </summary>
        Public Overloads Sub ServerOperAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrPara() As String, ByVal nServOper As Integer)
            Me.ServerOperAsync(cXxkMm, cConnPara_jh, arrPara, nServOper, Nothing)
        End Sub
        ''' <summary>
        ''' userState comes back unchanged as UserState in the completed event args. It is how a
        ''' caller with several calls in flight matches each reply to its request.
        ''' </summary>
        Public Overloads Sub ServerOperAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrPara() As String, ByVal nServOper As Integer, ByVal userState As Object)
            ' The delegate is created lazily, once per instance. The Nothing check is the only
            ' thing that decides whether it is built.
            If (Me.ServerOperOperationCompleted Is Nothing) Then
                Me.ServerOperOperationCompleted = AddressOf Me.OnServerOperOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback is posted later through the
            ' synchronization context captured when the call was made, so in a UI application the
            ' handler runs on the thread that started the call. The argument array follows the
            ' same positional rule as the synchronous version.
            Me.InvokeAsync("ServerOper", New Object() {cXxkMm, cConnPara_jh, arrPara, nServOper}, Me.ServerOperOperationCompleted, userState)
        End Sub
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs built by the protocol base class, which is why the
        ''' cast below does not fail for callbacks routed here.
        ''' </summary>
        Private Sub OnServerOperOperationCompleted(ByVal arg As Object)
            ' ServerOperCompletedEvent is the backing field Visual Basic creates for the
            ' ServerOperCompleted event. Testing it skips building the event args when no handler
            ' is attached.
            If (Not (Me.ServerOperCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are forwarded as received. A handler should check
                ' Error and Cancelled before it uses the result, because a failed or cancelled
                ' call carries no usable value.
                RaiseEvent ServerOperCompleted(Me, New ServerOperCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The enum argument is written by the XML serializer under its member name, not its
        ''' number. Renaming a member of Enums.ServerPara therefore changes what the server
        ''' receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ServerPara", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerPara(ByVal enServerPara As Enums.ServerPara, ByVal cPara1 As String) As Object
            ' Both arguments go in the order enServerPara, cPara1. The enum is boxed into the
            ' object array, and the serializer uses its declared parameter type to write it.
            Dim results() As Object = Me.Invoke("ServerPara", New Object() {enServerPara, cPara1})
            ' Converting to Object changes nothing. The caller gets whatever runtime type the
            ' deserializer built from the response element, so it has to test that type before
            ' converting.
            Return CType(results(0),Object)
        End Function
        Public Overloads Sub ServerParaAsync(ByVal enServerPara As Enums.ServerPara, ByVal cPara1 As String)
            Me.ServerParaAsync(enServerPara, cPara1, Nothing)
        End Sub
        ''' <summary>
        ''' Follows the same lazy-delegate and userState pattern as ServerOperAsync, with its own
        ''' field and event, so ServerPara replies never reach ServerOper handlers.
        ''' </summary>
        Public Overloads Sub ServerParaAsync(ByVal enServerPara As Enums.ServerPara, ByVal cPara1 As String, ByVal userState As Object)
            If (Me.ServerParaOperationCompleted Is Nothing) Then
                Me.ServerParaOperationCompleted = AddressOf Me.OnServerParaOperationCompleted
            End If
            Me.InvokeAsync("ServerPara", New Object() {enServerPara, cPara1}, Me.ServerParaOperationCompleted, userState)
        End Sub
        Private Sub OnServerParaOperationCompleted(ByVal arg As Object)
            ' Checks the ServerParaCompleted backing field, so a reply that arrives with no
            ' handler attached is discarded without raising anything.
            If (Not (Me.ServerParaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerParaCompleted(Me, New ServerParaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' aSqlComma is sent as a single element holding one child string per array entry, in array
        ''' order. nFlag is passed through unchanged as an integer element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDataSet", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal aSqlComma() As String, ByVal nFlag As Integer) As System.Data.DataSet
            ' The array here is positional, so it must match the signature order cXxkMm,
            ' cConnPara_jh, aSqlComma, nFlag. Swapping cXxkMm and cConnPara_jh would still
            ' compile, because both are String.
            Dim results() As Object = Me.Invoke("GetDataSet", New Object() {cXxkMm, cConnPara_jh, aSqlComma, nFlag})
            ' The DataSet is rebuilt on the client from the schema and data in the response. If
            ' results(0) is Nothing, CType yields Nothing rather than failing, so callers should
            ' test for it.
            Return CType(results(0),System.Data.DataSet)
        End Function
        Public Overloads Sub GetDataSetAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal aSqlComma() As String, ByVal nFlag As Integer)
            Me.GetDataSetAsync(cXxkMm, cConnPara_jh, aSqlComma, nFlag, Nothing)
        End Sub
        ''' <summary>
        ''' Has the same parameter order as GetDataSet, plus userState. The array contents must stay
        ''' in step with the synchronous call if either signature changes.
        ''' </summary>
        Public Overloads Sub GetDataSetAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal aSqlComma() As String, ByVal nFlag As Integer, ByVal userState As Object)
            If (Me.GetDataSetOperationCompleted Is Nothing) Then
                Me.GetDataSetOperationCompleted = AddressOf Me.OnGetDataSetOperationCompleted
            End If
            Me.InvokeAsync("GetDataSet", New Object() {cXxkMm, cConnPara_jh, aSqlComma, nFlag}, Me.GetDataSetOperationCompleted, userState)
        End Sub
        Private Sub OnGetDataSetOperationCompleted(ByVal arg As Object)
            ' Raises GetDataSetCompleted only when a handler is attached. The DataSet itself
            ' travels inside invokeArgs.Results.
            If (Not (Me.GetDataSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDataSetCompleted(Me, New GetDataSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Has the same shape as GetDataSet, except that the third argument is a single string,
        ''' cNoBmc_jh, instead of an array. It is serialized as one text element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetXmDataSet", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetXmDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cNoBmc_jh As String, ByVal nFlag As Integer) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetXmDataSet", New Object() {cXxkMm, cConnPara_jh, cNoBmc_jh, nFlag})
            ' Returns the deserialized DataSet, or Nothing when the response carries no value.
            Return CType(results(0),System.Data.DataSet)
        End Function
        Public Overloads Sub GetXmDataSetAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cNoBmc_jh As String, ByVal nFlag As Integer)
            Me.GetXmDataSetAsync(cXxkMm, cConnPara_jh, cNoBmc_jh, nFlag, Nothing)
        End Sub
        ''' <summary>
        ''' Routes completion through its own field and event, so GetXmDataSet replies are kept
        ''' apart from GetDataSet replies even when both are pending.
        ''' </summary>
        Public Overloads Sub GetXmDataSetAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cNoBmc_jh As String, ByVal nFlag As Integer, ByVal userState As Object)
            If (Me.GetXmDataSetOperationCompleted Is Nothing) Then
                Me.GetXmDataSetOperationCompleted = AddressOf Me.OnGetXmDataSetOperationCompleted
            End If
            Me.InvokeAsync("GetXmDataSet", New Object() {cXxkMm, cConnPara_jh, cNoBmc_jh, nFlag}, Me.GetXmDataSetOperationCompleted, userState)
        End Sub
        Private Sub OnGetXmDataSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetXmDataSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetXmDataSetCompleted(Me, New GetXmDataSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' DatumAccess_ds and DatumAccess take the same four strings in the same order, but they
        ''' are different server operations with different SOAPAction values. Picking one decides
        ''' whether a DataSet or a DataTable comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DatumAccess_ds", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DatumAccess_ds(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String) As System.Data.DataSet
            ' The order selCommandStr then dsTbName matters: both are String, so swapping them
            ' compiles but sends each value under the other element name.
            Dim results() As Object = Me.Invoke("DatumAccess_ds", New Object() {cXxkMm, cConnPara_jh, selCommandStr, dsTbName})
            Return CType(results(0),System.Data.DataSet)
        End Function
        Public Overloads Sub DatumAccess_dsAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String)
            Me.DatumAccess_dsAsync(cXxkMm, cConnPara_jh, selCommandStr, dsTbName, Nothing)
        End Sub
        ''' <summary>
        ''' The async form keeps the same four-string order, with userState appended after them.
        ''' </summary>
        Public Overloads Sub DatumAccess_dsAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String, ByVal userState As Object)
            If (Me.DatumAccess_dsOperationCompleted Is Nothing) Then
                Me.DatumAccess_dsOperationCompleted = AddressOf Me.OnDatumAccess_dsOperationCompleted
            End If
            Me.InvokeAsync("DatumAccess_ds", New Object() {cXxkMm, cConnPara_jh, selCommandStr, dsTbName}, Me.DatumAccess_dsOperationCompleted, userState)
        End Sub
        Private Sub OnDatumAccess_dsOperationCompleted(ByVal arg As Object)
            ' Raises DatumAccess_dsCompleted only when subscribed; the handler receives the
            ' DataSet through the forwarded Results array.
            If (Not (Me.DatumAccess_dsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DatumAccess_dsCompleted(Me, New DatumAccess_dsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Has the same request as DatumAccess_ds under a separate action. The response is read as
        ''' a DataTable, which the serializer also rebuilds from schema plus data.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DatumAccess", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DatumAccess(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("DatumAccess", New Object() {cXxkMm, cConnPara_jh, selCommandStr, dsTbName})
            ' If results(0) holds something other than a DataTable, this conversion throws. An
            ' unexpected response therefore fails here, not later in the caller.
            Return CType(results(0),System.Data.DataTable)
        End Function
        Public Overloads Sub DatumAccessAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String)
            Me.DatumAccessAsync(cXxkMm, cConnPara_jh, selCommandStr, dsTbName, Nothing)
        End Sub
        ''' <summary>
        ''' Uses its own callback field, so a DatumAccess reply is never delivered to DatumAccess_ds
        ''' handlers.
        ''' </summary>
        Public Overloads Sub DatumAccessAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String, ByVal userState As Object)
            If (Me.DatumAccessOperationCompleted Is Nothing) Then
                Me.DatumAccessOperationCompleted = AddressOf Me.OnDatumAccessOperationCompleted
            End If
            Me.InvokeAsync("DatumAccess", New Object() {cXxkMm, cConnPara_jh, selCommandStr, dsTbName}, Me.DatumAccessOperationCompleted, userState)
        End Sub
        Private Sub OnDatumAccessOperationCompleted(ByVal arg As Object)
            ' The DataTable result is forwarded unchanged inside the event args.
            If (Not (Me.DatumAccessCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DatumAccessCompleted(Me, New DatumAccessCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes eight arguments, six strings followed by two integers. cWhere and cSortFD_jh are
        ''' adjacent strings, so passing them in the wrong order compiles silently.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetWj1DataSet", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWj1DataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As System.Data.DataSet
            ' Array order is cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh,
            ' nStartNu, nRecCount. nStartNu and nRecCount are sent exactly as given, with no range
            ' check on this side.
            Dim results() As Object = Me.Invoke("GetWj1DataSet", New Object() {cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount})
            Return CType(results(0),System.Data.DataSet)
        End Function
        Public Overloads Sub GetWj1DataSetAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer)
            Me.GetWj1DataSetAsync(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount, Nothing)
        End Sub
        ''' <summary>
        ''' Carries the same eight arguments as GetWj1DataSet, plus userState. Both argument lists
        ''' must be edited together.
        ''' </summary>
        Public Overloads Sub GetWj1DataSetAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer, ByVal userState As Object)
            If (Me.GetWj1DataSetOperationCompleted Is Nothing) Then
                Me.GetWj1DataSetOperationCompleted = AddressOf Me.OnGetWj1DataSetOperationCompleted
            End If
            Me.InvokeAsync("GetWj1DataSet", New Object() {cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount}, Me.GetWj1DataSetOperationCompleted, userState)
        End Sub
        Private Sub OnGetWj1DataSetOperationCompleted(ByVal arg As Object)
            ' Raises GetWj1DataSetCompleted only when a handler exists; otherwise the DataSet
            ' reply is discarded.
            If (Not (Me.GetWj1DataSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWj1DataSetCompleted(Me, New GetWj1DataSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends the same eight arguments as GetWj1DataSet, but to a separate action, and reads the
        ''' reply as a DataTable instead of a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetWj1Table", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWj1Table(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetWj1Table", New Object() {cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount})
            ' A response that holds no DataTable makes this conversion throw, or yield Nothing for
            ' an empty value.
            Return CType(results(0),System.Data.DataTable)
        End Function
        Public Overloads Sub GetWj1TableAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer)
            Me.GetWj1TableAsync(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount, Nothing)
        End Sub
        ''' <summary>
        ''' The async variant uses the same eight-argument order, with its own lazily created
        ''' callback.
        ''' </summary>
        Public Overloads Sub GetWj1TableAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer, ByVal userState As Object)
            If (Me.GetWj1TableOperationCompleted Is Nothing) Then
                Me.GetWj1TableOperationCompleted = AddressOf Me.OnGetWj1TableOperationCompleted
            End If
            Me.InvokeAsync("GetWj1Table", New Object() {cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount}, Me.GetWj1TableOperationCompleted, userState)
        End Sub
        Private Sub OnGetWj1TableOperationCompleted(ByVal arg As Object)
            ' Raises GetWj1TableCompleted with the forwarded Results, Error, Cancelled and
            ' UserState.
            If (Not (Me.GetWj1TableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWj1TableCompleted(Me, New GetWj1TableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes three strings; cWher_jh is sent as a single text element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHbjsCount", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHbjsCount(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWher_jh As String) As Integer
            Dim results() As Object = Me.Invoke("GetHbjsCount", New Object() {cXxkMm, cConnPara_jh, cWher_jh})
            ' Converts the first result to Integer, which is the count the server returned.
            Return CType(results(0),Integer)
        End Function
        Public Overloads Sub GetHbjsCountAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWher_jh As String)
            Me.GetHbjsCountAsync(cXxkMm, cConnPara_jh, cWher_jh, Nothing)
        End Sub
        ''' <summary>
        ''' Follows the same lazy-delegate pattern, so the integer reply reaches only
        ''' GetHbjsCountCompleted handlers.
        ''' </summary>
        Public Overloads Sub GetHbjsCountAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWher_jh As String, ByVal userState As Object)
            If (Me.GetHbjsCountOperationCompleted Is Nothing) Then
                Me.GetHbjsCountOperationCompleted = AddressOf Me.OnGetHbjsCountOperationCompleted
            End If
            Me.InvokeAsync("GetHbjsCount", New Object() {cXxkMm, cConnPara_jh, cWher_jh}, Me.GetHbjsCountOperationCompleted, userState)
        End Sub
        Private Sub OnGetHbjsCountOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed, so without a handler the count is lost.
            If (Not (Me.GetHbjsCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHbjsCountCompleted(Me, New GetHbjsCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' nDetail is an Enums.DatumOperDetail value and travels by member name. The same enum type
        ''' is shared with DatumOpera2, DatumOpera3 and DatumFjToFj, so renaming one of its members
        ''' affects all four operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DatumOperate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DatumOperate(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal nDetail As Enums.DatumOperDetail) As Object
            Dim results() As Object = Me.Invoke("DatumOperate", New Object() {cXxkMm, cConnPara_jh, selCommandStr, nDetail})
            ' The result is typed Object, so its runtime type depends on the response. Callers
            ' must inspect it before casting.
            Return CType(results(0),Object)
        End Function
        Public Overloads Sub DatumOperateAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal nDetail As Enums.DatumOperDetail)
            Me.DatumOperateAsync(cXxkMm, cConnPara_jh, selCommandStr, nDetail, Nothing)
        End Sub
        ''' <summary>
        ''' Places nDetail last in the array, after selCommandStr, matching the synchronous call.
        ''' </summary>
        Public Overloads Sub DatumOperateAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal nDetail As Enums.DatumOperDetail, ByVal userState As Object)
            If (Me.DatumOperateOperationCompleted Is Nothing) Then
                Me.DatumOperateOperationCompleted = AddressOf Me.OnDatumOperateOperationCompleted
            End If
            Me.InvokeAsync("DatumOperate", New Object() {cXxkMm, cConnPara_jh, selCommandStr, nDetail}, Me.DatumOperateOperationCompleted, userState)
        End Sub
        Private Sub OnDatumOperateOperationCompleted(ByVal arg As Object)
            ' Raises DatumOperateCompleted only when a handler is attached.
            If (Not (Me.DatumOperateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DatumOperateCompleted(Me, New DatumOperateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' arrCommandStr is sent as one element holding one child string per entry, in array order.
        ''' The reply is read as a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DatumOpera2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DatumOpera2(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal nDetail As Enums.DatumOperDetail) As String
            Dim results() As Object = Me.Invoke("DatumOpera2", New Object() {cXxkMm, cConnPara_jh, arrCommandStr, nDetail})
            ' Returns the string from the first result slot, or Nothing if the reply carries none.
            Return CType(results(0),String)
        End Function
        Public Overloads Sub DatumOpera2Async(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal nDetail As Enums.DatumOperDetail)
            Me.DatumOpera2Async(cXxkMm, cConnPara_jh, arrCommandStr, nDetail, Nothing)
        End Sub
        ''' <summary>
        ''' Has the same argument order as DatumOpera2, with userState appended for matching replies
        ''' in the completed event.
        ''' </summary>
        Public Overloads Sub DatumOpera2Async(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal nDetail As Enums.DatumOperDetail, ByVal userState As Object)
            If (Me.DatumOpera2OperationCompleted Is Nothing) Then
                Me.DatumOpera2OperationCompleted = AddressOf Me.OnDatumOpera2OperationCompleted
            End If
            Me.InvokeAsync("DatumOpera2", New Object() {cXxkMm, cConnPara_jh, arrCommandStr, nDetail}, Me.DatumOpera2OperationCompleted, userState)
        End Sub
        Private Sub OnDatumOpera2OperationCompleted(ByVal arg As Object)
            ' Forwards the string result and any error through DatumOpera2CompletedEventArgs.
            If (Not (Me.DatumOpera2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DatumOpera2Completed(Me, New DatumOpera2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' arrCommandStr and arrParaStri are both String arrays, so passing them in swapped order
        ''' compiles. The server would then receive each array under the other element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DatumOpera3", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DatumOpera3(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal arrParaStri() As String, ByVal nDetail As Enums.DatumOperDetail) As String
            ' Both arrays go into the object array as separate entries, in signature order,
            ' followed by nDetail.
            Dim results() As Object = Me.Invoke("DatumOpera3", New Object() {cXxkMm, cConnPara_jh, arrCommandStr, arrParaStri, nDetail})
            Return CType(results(0),String)
        End Function
        Public Overloads Sub DatumOpera3Async(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal arrParaStri() As String, ByVal nDetail As Enums.DatumOperDetail)
            Me.DatumOpera3Async(cXxkMm, cConnPara_jh, arrCommandStr, arrParaStri, nDetail, Nothing)
        End Sub
        ''' <summary>
        ''' The async form must list the two arrays in the same order as the synchronous call.
        ''' </summary>
        Public Overloads Sub DatumOpera3Async(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal arrParaStri() As String, ByVal nDetail As Enums.DatumOperDetail, ByVal userState As Object)
            If (Me.DatumOpera3OperationCompleted Is Nothing) Then
                Me.DatumOpera3OperationCompleted = AddressOf Me.OnDatumOpera3OperationCompleted
            End If
            Me.InvokeAsync("DatumOpera3", New Object() {cXxkMm, cConnPara_jh, arrCommandStr, arrParaStri, nDetail}, Me.DatumOpera3OperationCompleted, userState)
        End Sub
        Private Sub OnDatumOpera3OperationCompleted(ByVal arg As Object)
            ' Raises DatumOpera3Completed only when subscribed.
            If (Not (Me.DatumOpera3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DatumOpera3Completed(Me, New DatumOpera3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' selCommandStr and cPara1 are both String and sit next to each other, so their order must
        ''' be kept. nBh is passed as an integer element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DatumParaExecute", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DatumParaExecute(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal cPara1 As String, ByVal nBh As Integer) As Integer
            Dim results() As Object = Me.Invoke("DatumParaExecute", New Object() {cXxkMm, cConnPara_jh, selCommandStr, cPara1, nBh})
            ' Converts the first result to Integer.
            Return CType(results(0),Integer)
        End Function
        Public Overloads Sub DatumParaExecuteAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal cPara1 As String, ByVal nBh As Integer)
            Me.DatumParaExecuteAsync(cXxkMm, cConnPara_jh, selCommandStr, cPara1, nBh, Nothing)
        End Sub
        ''' <summary>
        ''' Uses the same five-argument order as DatumParaExecute, with userState last.
        ''' </summary>
        Public Overloads Sub DatumParaExecuteAsync(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal cPara1 As String, ByVal nBh As Integer, ByVal userState As Object)
            If (Me.DatumParaExecuteOperationCompleted Is Nothing) Then
                Me.DatumParaExecuteOperationCompleted = AddressOf Me.OnDatumParaExecuteOperationCompleted
            End If
            Me.InvokeAsync("DatumParaExecute", New Object() {cXxkMm, cConnPara_jh, selCommandStr, cPara1, nBh}, Me.DatumParaExecuteOperationCompleted, userState)
        End Sub
        Private Sub OnDatumParaExecuteOperationCompleted(ByVal arg As Object)
            ' Raises DatumParaExecuteCompleted when a handler is attached; otherwise the integer
            ' reply is discarded.
            If (Not (Me.DatumParaExecuteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DatumParaExecuteCompleted(Me, New DatumParaExecuteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The first three arguments describe the source side and the next three the target side,
        ''' mirroring each other. Because all six are String, swapping source and target compiles
        ''' and sends the values under the wrong element names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DatumFjToFj", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DatumFjToFj(ByVal cSourceMm As String, ByVal cConnPara_jh1 As String, ByVal cSourceF As String, ByVal cTargetMm As String, ByVal cConnPara_jh2 As String, ByVal cTargetF As String, ByVal nDetail As Enums.DatumOperDetail) As String
            ' Array order must be source triple, then target triple, then nDetail, exactly as in
            ' the signature.
            Dim results() As Object = Me.Invoke("DatumFjToFj", New Object() {cSourceMm, cConnPara_jh1, cSourceF, cTargetMm, cConnPara_jh2, cTargetF, nDetail})
            Return CType(results(0),String)
        End Function
        Public Overloads Sub DatumFjToFjAsync(ByVal cSourceMm As String, ByVal cConnPara_jh1 As String, ByVal cSourceF As String, ByVal cTargetMm As String, ByVal cConnPara_jh2 As String, ByVal cTargetF As String, ByVal nDetail As Enums.DatumOperDetail)
            Me.DatumFjToFjAsync(cSourceMm, cConnPara_jh1, cSourceF, cTargetMm, cConnPara_jh2, cTargetF, nDetail, Nothing)
        End Sub
        ''' <summary>
        ''' The async form repeats the same six-string-plus-enum order, with userState appended.
        ''' </summary>
        Public Overloads Sub DatumFjToFjAsync(ByVal cSourceMm As String, ByVal cConnPara_jh1 As String, ByVal cSourceF As String, ByVal cTargetMm As String, ByVal cConnPara_jh2 As String, ByVal cTargetF As String, ByVal nDetail As Enums.DatumOperDetail, ByVal userState As Object)
            If (Me.DatumFjToFjOperationCompleted Is Nothing) Then
                Me.DatumFjToFjOperationCompleted = AddressOf Me.OnDatumFjToFjOperationCompleted
            End If
            Me.InvokeAsync("DatumFjToFj", New Object() {cSourceMm, cConnPara_jh1, cSourceF, cTargetMm, cConnPara_jh2, cTargetF, nDetail}, Me.DatumFjToFjOperationCompleted, userState)
        End Sub
        Private Sub OnDatumFjToFjOperationCompleted(ByVal arg As Object)
            ' Raises DatumFjToFjCompleted only when subscribed. The string result, error and
            ' cancel flag are forwarded unchanged.
            If (Not (Me.DatumFjToFjCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DatumFjToFjCompleted(Me, New DatumFjToFjCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
    End Class
End Namespace
