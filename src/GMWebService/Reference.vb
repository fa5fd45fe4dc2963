Namespace GMWebService

    ''' <summary>
    ''' SOAP client for the search service. Every operation has a blocking form and an Async form
    ''' that reports through a matching Completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GmWebSearchSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class GmWebSearch
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Callback handed to InvokeAsync for GetDisplayCode. It stays Nothing until the first
        ''' GetDisplayCodeAsync call and is then reused. Each of the seven callback fields that
        ''' follow works the same way for its own operation.
        ''' </summary>
        Private GetDisplayCodeOperationCompleted As System.Threading.SendOrPostCallback

        Private addQuotOperationCompleted As System.Threading.SendOrPostCallback

        Private transValOperationCompleted As System.Threading.SendOrPostCallback

        Private PeriodDTOperationCompleted As System.Threading.SendOrPostCallback

        Private DateDTOperationCompleted As System.Threading.SendOrPostCallback

        Private GetCategoryDimensionDTOperationCompleted As System.Threading.SendOrPostCallback

        Private BindDimensionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' QueryData1's callback. It routes each reply to OnQueryData1OperationCompleted and from
        ''' there to the QueryData1Completed event.
        ''' </summary>
        Private QueryData1OperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True once the credential choice counts as explicit, either because UseDefaultCredentials
        ''' was set through this type or because the constructor found a non-local address. While it
        ''' stays False, the Url setter may switch default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Takes the address from the add-in's settings, then decides whether default credentials
        ''' start on and whether that choice may be undone later.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigned through the shadowing setter. At this point MyBase.Url is still unset, so
            ' the credential check in the setter does nothing here.
            Me.Url = Global.GMExcelAddIn.My.MySettings.Default.GMExcelAddIn_GMWebService_GmWebSearch
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing property, which marks the choice as explicit.
                ' The next line resets the flag, so the order of the two lines matters.
                Me.UseDefaultCredentials = true
                ' Left False so that moving Url to a non-local address later turns these implicit
                ' credentials off again.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local address counts as an explicit choice, so later Url changes never
                ' touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows, not Overrides: code that holds this object as a SoapHttpClientProtocol bypasses
        ''' the credential handling below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads straight from the base class; only the setter adds behaviour.
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are switched off only when all three hold: the current
                ' address is a local one, the caller never set UseDefaultCredentials, and the new
                ' address is not local. This check reads MyBase.Url before the assignment below,
                ' so it must stay above it.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so that the explicit flag stays False.
                    ' Going through Me.UseDefaultCredentials would set the flag to True and freeze
                    ' the choice.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows as well, so only assignments made through this type record the choice as
        ''' explicit.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reports the base value, which the Url setter may already have changed without
                ' this flag being set.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Assigns the base property first; the flag set on the next line is what tells the
                ' Url setter to leave this value alone.
                MyBase.UseDefaultCredentials = value
                ' Marks the choice as explicit, so a later Url change keeps this value instead of
                ' turning default credentials off.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Each Completed event is raised only from its matching On...OperationCompleted method,
        ''' with this client as sender. Its args object throws on Result if the call failed or was
        ''' cancelled.
        ''' </summary>
        Public Event GetDisplayCodeCompleted As GetDisplayCodeCompletedEventHandler

        Public Event addQuotCompleted As addQuotCompletedEventHandler

        Public Event transValCompleted As transValCompletedEventHandler

        Public Event PeriodDTCompleted As PeriodDTCompletedEventHandler

        Public Event DateDTCompleted As DateDTCompletedEventHandler

        Public Event GetCategoryDimensionDTCompleted As GetCategoryDimensionDTCompletedEventHandler

        Public Event BindDimensionCompleted As BindDimensionCompletedEventHandler

        ''' <summary>
        ''' Raised for QueryData1. The returned table comes through Result and the service's message
        ''' text through strMessage.
        ''' </summary>
        Public Event QueryData1Completed As QueryData1CompletedEventHandler

        ''' <summary>
        ''' The SOAP action and both namespaces must match what the service declares, or the call
        ''' fails on the server side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDisplayCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDisplayCode() As String()
            ' A zero-length argument array, because the operation takes no parameters.
            Dim results() As Object = Me.Invoke("GetDisplayCode", New Object(-1) {})
            ' Index 0 holds the return value. A reply whose value is Nothing yields Nothing, since
            ' CType of Nothing to an array type is Nothing.
            Return CType(results(0),String())
        End Function

        ''' <summary>
        ''' Convenience overload that starts the call with Nothing as userState, so handlers see
        ''' Nothing as UserState.
        ''' </summary>
        Public Overloads Sub GetDisplayCodeAsync()
            Me.GetDisplayCodeAsync(Nothing)
        End Sub

        ''' <summary>
        ''' The completion callback is created on first use and reused for every later call of this
        ''' operation.
        ''' </summary>
        Public Overloads Sub GetDisplayCodeAsync(ByVal userState As Object)
            ' The delegate is built only on the first asynchronous call. The same test-and-assign
            ' appears in every Async overload in this class.
            If (Me.GetDisplayCodeOperationCompleted Is Nothing) Then
                Me.GetDisplayCodeOperationCompleted = AddressOf Me.OnGetDisplayCodeOperationCompleted
            End If
            ' userState is handed back in the completion event and is the key CancelAsync uses.
            ' Give each outstanding call its own userState so that one call can be singled out.
            Me.InvokeAsync("GetDisplayCode", New Object(-1) {}, Me.GetDisplayCodeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Receives the framework's completion object for one GetDisplayCode call and turns it into
        ''' the typed GetDisplayCodeCompletedEventArgs.
        ''' </summary>
        Private Sub OnGetDisplayCodeOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the reply, including any error, is dropped without
            ' notice.
            If (Not (Me.GetDisplayCodeCompletedEvent) Is Nothing) Then
                ' The framework passes InvokeCompletedEventArgs, whose Results follow the same
                ' order as the synchronous call: return value first, then the ByRef values.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args keep Error and Cancelled as given, so handlers must check them or let
                ' Result throw.
                RaiseEvent GetDisplayCodeCompleted(Me, New GetDisplayCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' addQuot takes one string and returns one string. The wrapped request carries a single
        ''' element named str.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/addQuot", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function addQuot(ByVal str As String) As String
            ' The argument array order must match the parameter list, here a single element.
            Dim results() As Object = Me.Invoke("addQuot", New Object() {str})
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Passes Nothing as userState to the full overload.
        ''' </summary>
        Public Overloads Sub addQuotAsync(ByVal str As String)
            Me.addQuotAsync(str, Nothing)
        End Sub

        ''' <summary>
        ''' Same lazy-callback pattern as GetDisplayCodeAsync; the result arrives later through
        ''' addQuotCompleted.
        ''' </summary>
        Public Overloads Sub addQuotAsync(ByVal str As String, ByVal userState As Object)
            If (Me.addQuotOperationCompleted Is Nothing) Then
                Me.addQuotOperationCompleted = AddressOf Me.OnaddQuotOperationCompleted
            End If
            ' Only str goes into the request. userState stays on the client and comes back in the
            ' event args.
            Me.InvokeAsync("addQuot", New Object() {str}, Me.addQuotOperationCompleted, userState)
        End Sub

        Private Sub OnaddQuotOperationCompleted(ByVal arg As Object)
            If (Not (Me.addQuotCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Result on these args returns results(0) as a String, after the error and
                ' cancellation check.
                RaiseEvent addQuotCompleted(Me, New addQuotCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' transVal has the same shape as addQuot, one string in and one string out, but uses its
        ''' own SOAP action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/transVal", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function transVal(ByVal str As String) As String
            Dim results() As Object = Me.Invoke("transVal", New Object() {str})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub transValAsync(ByVal str As String)
            ' Passes Nothing as userState to the full overload.
            Me.transValAsync(str, Nothing)
        End Sub

        Public Overloads Sub transValAsync(ByVal str As String, ByVal userState As Object)
            If (Me.transValOperationCompleted Is Nothing) Then
                Me.transValOperationCompleted = AddressOf Me.OntransValOperationCompleted
            End If
            ' str is the only argument sent; userState travels alongside it locally but is not
            ' part of the request.
            Me.InvokeAsync("transVal", New Object() {str}, Me.transValOperationCompleted, userState)
        End Sub

        Private Sub OntransValOperationCompleted(ByVal arg As Object)
            If (Not (Me.transValCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when a transValCompleted handler is attached; otherwise the reply is
                ' discarded.
                RaiseEvent transValCompleted(Me, New transValCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' PeriodDT sends strCode plus four values that also come back. The request therefore
        ''' carries five elements, and the reply carries the table plus four strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PeriodDT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PeriodDT(ByVal strCode As String, ByRef strDateYear As String, ByRef strDateQuarter As String, ByRef strDateMonth As String, ByRef strFieldGroupId As String) As System.Data.DataTable
            ' All five values go into the request in declaration order, including the current
            ' contents of the four ByRef strings.
            Dim results() As Object = Me.Invoke("PeriodDT", New Object() {strCode, strDateYear, strDateQuarter, strDateMonth, strFieldGroupId})
            ' Invoke returns the operation's return value at index 0, followed by the ByRef
            ' parameters in declaration order. The values sent in are overwritten with the ones
            ' the service sends back.
            strDateYear = CType(results(1),String)
            strDateQuarter = CType(results(2),String)
            strDateMonth = CType(results(3),String)
            strFieldGroupId = CType(results(4),String)
            ' Example: if the reply holds table T and the strings a, b, c and d, the caller ends
            ' with strDateYear=a, strDateQuarter=b, strDateMonth=c and strFieldGroupId=d, and gets
            ' T back.
            Return CType(results(0),System.Data.DataTable)
        End Function

        ''' <summary>
        ''' The async form passes the former ByRef values by value. The values the service returns
        ''' arrive only through the completion event's properties.
        ''' </summary>
        Public Overloads Sub PeriodDTAsync(ByVal strCode As String, ByVal strDateYear As String, ByVal strDateQuarter As String, ByVal strDateMonth As String, ByVal strFieldGroupId As String)
            ' Passes Nothing as userState to the full overload.
            Me.PeriodDTAsync(strCode, strDateYear, strDateQuarter, strDateMonth, strFieldGroupId, Nothing)
        End Sub

        Public Overloads Sub PeriodDTAsync(ByVal strCode As String, ByVal strDateYear As String, ByVal strDateQuarter As String, ByVal strDateMonth As String, ByVal strFieldGroupId As String, ByVal userState As Object)
            If (Me.PeriodDTOperationCompleted Is Nothing) Then
                Me.PeriodDTOperationCompleted = AddressOf Me.OnPeriodDTOperationCompleted
            End If
            ' The four date and group values are sent as they are now. Their returned values are
            ' read from PeriodDTCompletedEventArgs at indices 1 to 4.
            Me.InvokeAsync("PeriodDT", New Object() {strCode, strDateYear, strDateQuarter, strDateMonth, strFieldGroupId}, Me.PeriodDTOperationCompleted, userState)
        End Sub

        Private Sub OnPeriodDTOperationCompleted(ByVal arg As Object)
            If (Not (Me.PeriodDTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args expose the table and the four returned strings, each guarded by
                ' the error and cancellation check.
                RaiseEvent PeriodDTCompleted(Me, New PeriodDTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' DateDT takes a period string and a Boolean and returns a table; neither argument comes
        ''' back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DateDT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DateDT(ByVal strPeriod As String, ByVal blnRepublic As Boolean) As System.Data.DataTable
            ' The Boolean is boxed into the Object array in second place, matching its parameter
            ' position.
            Dim results() As Object = Me.Invoke("DateDT", New Object() {strPeriod, blnRepublic})
            ' A reply without a table yields Nothing here instead of an exception.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub DateDTAsync(ByVal strPeriod As String, ByVal blnRepublic As Boolean)
            Me.DateDTAsync(strPeriod, blnRepublic, Nothing)
        End Sub

        Public Overloads Sub DateDTAsync(ByVal strPeriod As String, ByVal blnRepublic As Boolean, ByVal userState As Object)
            If (Me.DateDTOperationCompleted Is Nothing) Then
                Me.DateDTOperationCompleted = AddressOf Me.OnDateDTOperationCompleted
            End If
            ' The table arrives through DateDTCompletedEventArgs.Result once the call finishes.
            Me.InvokeAsync("DateDT", New Object() {strPeriod, blnRepublic}, Me.DateDTOperationCompleted, userState)
        End Sub

        Private Sub OnDateDTOperationCompleted(ByVal arg As Object)
            If (Not (Me.DateDTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DateDTCompleted(Me, New DateDTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' GetCategoryDimensionDT sends three tables and receives three tables back, plus a
        ''' Boolean. Whatever tables the caller passes are serialized into the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCategoryDimensionDT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCategoryDimensionDT(ByRef dt As System.Data.DataTable, ByRef dtItem As System.Data.DataTable, ByRef dtDimension As System.Data.DataTable) As Boolean
            Dim results() As Object = Me.Invoke("GetCategoryDimensionDT", New Object() {dt, dtItem, dtDimension})
            ' The caller's three table references are replaced by the tables the service returns,
            ' not filled in place.
            dt = CType(results(1),System.Data.DataTable)
            dtItem = CType(results(2),System.Data.DataTable)
            dtDimension = CType(results(3),System.Data.DataTable)
            ' CType unboxes results(0). If that slot holds Nothing, the result is False rather
            ' than an error.
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' The tables passed here are sent, but the async form never replaces the caller's
        ''' variables. The returned tables come through dt, dtItem and dtDimension on the completion
        ''' args.
        ''' </summary>
        Public Overloads Sub GetCategoryDimensionDTAsync(ByVal dt As System.Data.DataTable, ByVal dtItem As System.Data.DataTable, ByVal dtDimension As System.Data.DataTable)
            Me.GetCategoryDimensionDTAsync(dt, dtItem, dtDimension, Nothing)
        End Sub

        Public Overloads Sub GetCategoryDimensionDTAsync(ByVal dt As System.Data.DataTable, ByVal dtItem As System.Data.DataTable, ByVal dtDimension As System.Data.DataTable, ByVal userState As Object)
            If (Me.GetCategoryDimensionDTOperationCompleted Is Nothing) Then
                Me.GetCategoryDimensionDTOperationCompleted = AddressOf Me.OnGetCategoryDimensionDTOperationCompleted
            End If
            ' Arguments keep the same order as the synchronous form, so indices 1 to 3 of the
            ' reply line up with dt, dtItem and dtDimension.
            Me.InvokeAsync("GetCategoryDimensionDT", New Object() {dt, dtItem, dtDimension}, Me.GetCategoryDimensionDTOperationCompleted, userState)
        End Sub

        Private Sub OnGetCategoryDimensionDTOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCategoryDimensionDTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCategoryDimensionDTCompleted(Me, New GetCategoryDimensionDTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' BindDimension sends a string array and two values that it also receives back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BindDimension", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BindDimension(ByVal aryCode() As String, ByRef intFieldGroupId As Integer, ByRef blnBindProduct As Boolean) As System.Data.DataTable
            ' intFieldGroupId and blnBindProduct are boxed into the argument array before sending,
            ' after aryCode.
            Dim results() As Object = Me.Invoke("BindDimension", New Object() {aryCode, intFieldGroupId, blnBindProduct})
            ' Both ByRef values are overwritten with the service's reply, even when the caller
            ' does not need them back.
            intFieldGroupId = CType(results(1),Integer)
            blnBindProduct = CType(results(2),Boolean)
            ' Example: a call with intFieldGroupId=0 whose reply carries 3 leaves the caller's
            ' variable at 3 by this point, and this line returns the table.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub BindDimensionAsync(ByVal aryCode() As String, ByVal intFieldGroupId As Integer, ByVal blnBindProduct As Boolean)
            ' Passes Nothing as userState to the full overload.
            Me.BindDimensionAsync(aryCode, intFieldGroupId, blnBindProduct, Nothing)
        End Sub

        Public Overloads Sub BindDimensionAsync(ByVal aryCode() As String, ByVal intFieldGroupId As Integer, ByVal blnBindProduct As Boolean, ByVal userState As Object)
            If (Me.BindDimensionOperationCompleted Is Nothing) Then
                Me.BindDimensionOperationCompleted = AddressOf Me.OnBindDimensionOperationCompleted
            End If
            ' The two values go out by value. The updated ones come from
            ' BindDimensionCompletedEventArgs.intFieldGroupId and blnBindProduct.
            Me.InvokeAsync("BindDimension", New Object() {aryCode, intFieldGroupId, blnBindProduct}, Me.BindDimensionOperationCompleted, userState)
        End Sub

        Private Sub OnBindDimensionOperationCompleted(ByVal arg As Object)
            If (Not (Me.BindDimensionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BindDimensionCompleted(Me, New BindDimensionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' With Wrapped literal binding, the parameter names and order form the request elements.
        ''' Renaming or reordering a parameter changes what is sent to the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/QueryData1", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryData1(ByVal aryList() As String, ByVal strPeriod As String, ByVal strValueKind As String, ByVal blnRepublic As Boolean, ByVal strDateBegin As String, ByVal strDateEnd As String, ByRef strMessage As String, ByVal strSplitSym As String) As System.Data.DataTable
            ' strMessage is sent in seventh place, between strDateEnd and strSplitSym, even though
            ' only its returned value is read back.
            Dim results() As Object = Me.Invoke("QueryData1", New Object() {aryList, strPeriod, strValueKind, blnRepublic, strDateBegin, strDateEnd, strMessage, strSplitSym})
            ' Index 1, not 7: only ByRef parameters come back after the return value, and
            ' strMessage is the only one here.
            strMessage = CType(results(1),String)
            ' Example: a reply holding table T and the message m sets strMessage to m and returns
            ' T.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub QueryData1Async(ByVal aryList() As String, ByVal strPeriod As String, ByVal strValueKind As String, ByVal blnRepublic As Boolean, ByVal strDateBegin As String, ByVal strDateEnd As String, ByVal strMessage As String, ByVal strSplitSym As String)
            ' Passes Nothing as userState to the full overload.
            Me.QueryData1Async(aryList, strPeriod, strValueKind, blnRepublic, strDateBegin, strDateEnd, strMessage, strSplitSym, Nothing)
        End Sub

        Public Overloads Sub QueryData1Async(ByVal aryList() As String, ByVal strPeriod As String, ByVal strValueKind As String, ByVal blnRepublic As Boolean, ByVal strDateBegin As String, ByVal strDateEnd As String, ByVal strMessage As String, ByVal strSplitSym As String, ByVal userState As Object)
            If (Me.QueryData1OperationCompleted Is Nothing) Then
                Me.QueryData1OperationCompleted = AddressOf Me.OnQueryData1OperationCompleted
            End If
            ' The eight values go out in the same order as in the synchronous form. The service's
            ' message comes back only through QueryData1CompletedEventArgs.strMessage.
            Me.InvokeAsync("QueryData1", New Object() {aryList, strPeriod, strValueKind, blnRepublic, strDateBegin, strDateEnd, strMessage, strSplitSym}, Me.QueryData1OperationCompleted, userState)
        End Sub

        Private Sub OnQueryData1OperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryData1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read the table from Result and the message from strMessage, and both
                ' throw if the call failed.
                RaiseEvent QueryData1Completed(Me, New QueryData1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels only the pending call started with this same userState. Its completion event
        ''' reports Cancelled, and reading its results then throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Delegates to the base class. Shadows hides the base member only for callers typed as
            ' GmWebSearch, but both paths reach the same implementation.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Decides whether an address counts as local for the credential logic: the host must be
        ''' localhost in any letter case, and the port must be 1024 or above.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing address never counts as local, so the constructor and the Url setter
                ' treat it like a remote one.
                Return false
            End If
            ' A relative or malformed address throws UriFormatException here.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Holds the raw results array. Every accessor checks for an error or cancellation before
    ''' reading it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDisplayCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Left as received, so every index read below must agree with the order the service
        ''' replies in.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly can build these args. The base constructor stores
        ''' the error, the cancellation flag and userState, which RaiseExceptionIfNecessary checks.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String()
            Get
                ' Throws instead of returning data if the call failed or was cancelled:
                ' TargetInvocationException wrapping the error, or InvalidOperationException on
                ' cancellation.
                Me.RaiseExceptionIfNecessary
                ' Index 0 is the GetDisplayCode return value, cast back to a string array.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class addQuotCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Same role as in GetDisplayCodeCompletedEventArgs: the results from the service, kept as
        ''' received.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' The check runs on every read, so reading Result again after a failure throws
                ' again.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class transValCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Returns the transVal string from index 0 once the error and cancellation check has
        ''' passed.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PeriodDTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds five entries for a successful reply: the table, then the four strings in
        ''' PeriodDT's ByRef order.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The table returned by PeriodDT, from the same slot the synchronous form returns.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property

        Public ReadOnly Property strDateYear() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Indices 1 to 4 match the ByRef parameter order of PeriodDT: year, quarter,
                ' month, field group id.
                Return CType(Me.results(1),String)
            End Get
        End Property

        Public ReadOnly Property strDateQuarter() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property

        Public ReadOnly Property strDateMonth() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(3),String)
            End Get
        End Property

        Public ReadOnly Property strFieldGroupId() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The field group id is a string here, unlike BindDimension, where the field group
                ' id is an Integer.
                Return CType(Me.results(4),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DateDTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The table returned by DateDT. DateDT has no ByRef values, so this is the only accessor.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCategoryDimensionDTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the Boolean at index 0 and the three replacement tables at indices 1 to 3.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 0 is the Boolean return value. The three tables follow at indices 1 to 3,
                ' in parameter order.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property dt() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The replacement for the caller's dt, the same value the synchronous form would
                ' assign.
                Return CType(Me.results(1),System.Data.DataTable)
            End Get
        End Property

        Public ReadOnly Property dtItem() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),System.Data.DataTable)
            End Get
        End Property

        Public ReadOnly Property dtDimension() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The replacement for dtDimension, read from the last slot of the results.
                Return CType(Me.results(3),System.Data.DataTable)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BindDimensionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the table, then the field group id and the product flag, in BindDimension's ByRef
        ''' order.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property

        Public ReadOnly Property intFieldGroupId() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 is intFieldGroupId and index 2 is blnBindProduct, matching the ByRef
                ' order of BindDimension.
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property blnBindProduct() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType unboxes the flag. If that slot holds Nothing, the result is False.
                Return CType(Me.results(2),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each delegate receives the GmWebSearch instance as sender, because the
    ''' On...OperationCompleted methods pass Me.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetDisplayCodeCompletedEventHandler(ByVal sender As Object, ByVal e As GetDisplayCodeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub addQuotCompletedEventHandler(ByVal sender As Object, ByVal e As addQuotCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub transValCompletedEventHandler(ByVal sender As Object, ByVal e As transValCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub PeriodDTCompletedEventHandler(ByVal sender As Object, ByVal e As PeriodDTCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DateDTCompletedEventHandler(ByVal sender As Object, ByVal e As DateDTCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetCategoryDimensionDTCompletedEventHandler(ByVal sender As Object, ByVal e As GetCategoryDimensionDTCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub BindDimensionCompletedEventHandler(ByVal sender As Object, ByVal e As BindDimensionCompletedEventArgs)

    ''' <summary>
    ''' Handler type for QueryData1Completed. Its args expose both the table and the returned
    ''' message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub QueryData1CompletedEventHandler(ByVal sender As Object, ByVal e As QueryData1CompletedEventArgs)

    ''' <summary>
    ''' Carries the QueryData1 reply: the table at index 0 and the message at index 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryData1CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The table returned by QueryData1, after the error and cancellation check.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property

        Public ReadOnly Property strMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 is strMessage, the only ByRef value of QueryData1; the other seven
                ' arguments never come back.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

End Namespace
