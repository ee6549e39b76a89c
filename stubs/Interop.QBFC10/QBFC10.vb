' Stand-in for Interop.QBFC10, the COM SDK of the accounting host (QuickBooks Desktop), which
' neither exists nor can run here. It is not the host: it answers the queries the program sends
' from an XML company file that the run names in the environment variable QBFC10_COMPANY_FILE
' (stubs/Interop.QBFC10/SampleCompany.xml is one). With none named or none there, BeginSession
' throws as the host does when no company file is open. The SDK's interfaces are plain classes.
Imports System.Globalization
Imports System.Xml.Linq

Namespace Interop.QBFC10

    ''' <summary>
    ''' Mimics the QuickBooks SDK's request and response objects. Queries are appended to an
    ''' IMsgSetRequest, and their filters are set through OR properties that each return the same
    ''' filter object. DoRequests answers each query in append order against the XML that
    ''' BeginSession loaded, and wraps the matching records as Ret objects that read their fields
    ''' from the record's XML attributes.
    ''' </summary>
    Public Enum ENOpenMode
        omSingleUser
        omMultiUser
        omDontCare
    End Enum

    Public Enum ENRqOnError
        roeStop
        roeContinue
        roeRollback
    End Enum

    Public Enum ENActiveStatus
        asActiveOnly
        asInactiveOnly
        asAll
    End Enum

    Public Enum ENResponseType
        rtAccountQueryRs
        rtClassQueryRs
        rtEntityQueryRs
        rtItemQueryRs
        rtTxnQueryRs
    End Enum

    Public Enum ENTransactionDetailLevelFilter
        tdlfAll
        tdlfSummaryOnly
        tdlfAllExceptSummary
    End Enum

    ' The type names of the company file's transactions are these names without "ttf".
    Public Enum ENTxnTypeFilter
        ttfAll
        ttfARRefundCreditCard
        ttfBill
        ttfBillPaymentCheck
        ttfBillPaymentCreditCard
        ttfBuildAssembly
        ttfCharge
        ttfCheck
        ttfCreditCardCharge
        ttfCreditCardCredit
        ttfCreditMemo
        ttfDeposit
        ttfEstimate
        ttfInventoryAdjustment
        ttfInvoice
        ttfItemReceipt
        ttfJournalEntry
        ttfLiabilityAdjustment
        ttfPaycheck
        ttfPayrollLiabilityCheck
        ttfPurchaseOrder
        ttfReceivePayment
        ttfSalesOrder
        ttfSalesReceipt
        ttfSalesTaxPaymentCheck
        ttfTransfer
        ttfVendorCredit
        ttfYTDAdjustment
    End Enum

    Public Class QBSessionManager
        Private company As XElement

        ''' <summary>
        ''' Country and version are ignored here, while the SDK builds the request for the given
        ''' qbXML country and version.
        ''' </summary>
        Public Function CreateMsgSetRequest(ByVal country As String, ByVal majorVersion As Short, ByVal minorVersion As Short) As IMsgSetRequest
            Return New IMsgSetRequest()
        End Function

        ''' <summary>
        ''' Does nothing in this stub, while the SDK's OpenConnection connects to a running
        ''' QuickBooks and throws when it cannot, so here that failure shows up only at
        ''' BeginSession.
        ''' </summary>
        Public Sub OpenConnection(ByVal appID As String, ByVal appName As String)
        End Sub

        ' An empty path means the company file open in the host: the one QBFC10_COMPANY_FILE names.
        Public Sub BeginSession(ByVal qbFile As String, ByVal openMode As ENOpenMode)
            Dim path As String = If(qbFile <> "", qbFile, Environment.GetEnvironmentVariable("QBFC10_COMPANY_FILE"))
            If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then
                Throw New InvalidOperationException("Could not start QuickBooks: no company file is open.")
            End If
            company = XElement.Load(path)
        End Sub

        Public Sub EndSession()
            company = Nothing
        End Sub

        ''' <summary>
        ''' An empty body here, where the SDK closes the connection that OpenConnection made.
        ''' </summary>
        Public Sub CloseConnection()
        End Sub

        ' Answers the requests appended since the last ClearRequests, in order.
        Public Function DoRequests(ByVal request As IMsgSetRequest) As IMsgSetResponse
            If company Is Nothing Then Throw New InvalidOperationException("No session has begun.")
            Dim answers As New List(Of IResponse)
            For Each query As QueryBase In request.Queries
                answers.Add(query.Answer(company))
            Next
            Return New IMsgSetResponse(New IResponseList(answers))
        End Function
    End Class

    Public Class QBSessionManagerClass
        Inherits QBSessionManager
    End Class

#Region "Requests"

    Public Class RequestAttributes
        ''' <summary>
        ''' Stored but never read in this stub, where the SDK uses it to decide whether to stop,
        ''' continue or roll back after a failing request.
        ''' </summary>
        Public Property OnError As ENRqOnError
    End Class

    Public Class IMsgSetRequest
        Friend ReadOnly Queries As New List(Of QueryBase)
        Public ReadOnly Property Attributes As New RequestAttributes()

        Private Function Append(Of T As QueryBase)(ByVal query As T) As T
            Queries.Add(query)
            Return query
        End Function

        Public Function AppendAccountQueryRq() As IAccountQuery
            Return Append(New IAccountQuery())
        End Function

        Public Function AppendClassQueryRq() As IClassQuery
            Return Append(New IClassQuery())
        End Function

        Public Function AppendEntityQueryRq() As IEntityQuery
            Return Append(New IEntityQuery())
        End Function

        Public Function AppendItemQueryRq() As IItemQuery
            Return Append(New IItemQuery())
        End Function

        Public Function AppendTransactionQueryRq() As ITransactionQuery
            Return Append(New ITransactionQuery())
        End Function

        Public Sub ClearRequests()
            Queries.Clear()
        End Sub
    End Class

    Public Class ValueHolder(Of T)
        Private value As T
        Public ReadOnly Property IsSet As Boolean

        Public Sub New()
        End Sub

        Friend Sub New(ByVal initial As T)
            SetValue(initial)
        End Sub

        Public Sub SetValue(ByVal newValue As T)
            value = newValue
            _IsSet = True
        End Sub

        Public Function GetValue() As T
            Return value
        End Function

        Public Function GetAsString() As String
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class RetElementList
        Friend ReadOnly Names As New List(Of String)

        Public Sub Add(ByVal name As String)
            Names.Add(name)
        End Sub
    End Class

    ' The active-status filter of account and class queries (ORAccountListQuery.AccountListFilter,
    ' ORListQuery.ListFilter).
    Public Class ListFilter
        Public ReadOnly Property ActiveStatus As New ValueHolder(Of ENActiveStatus)

        Public ReadOnly Property AccountListFilter As ListFilter
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ListFilter As ListFilter
            Get
                Return Me
            End Get
        End Property

        Friend Function Keeps(ByVal row As XElement) As Boolean
            Dim active As Boolean = CStr(row.Attribute("IsActive")) <> "false"
            ' An unset ActiveStatus keeps inactive records too in this stub, while QuickBooks
            ' returns only active records when a list query sets no ActiveStatus.
            If Not ActiveStatus.IsSet OrElse ActiveStatus.GetValue = ENActiveStatus.asAll Then Return True
            Return active = (ActiveStatus.GetValue = ENActiveStatus.asActiveOnly)
        End Function
    End Class

    Public MustInherit Class QueryBase
        Public ReadOnly Property IncludeRetElementList As New RetElementList()

        Friend MustOverride Function Answer(ByVal company As XElement) As IResponse

        ' Status 0 with the list, or the host's status 1 when nothing matches.
        Friend Function Respond(Of T As RetBase, L As {RetList(Of T), New})(ByVal kind As ENResponseType, ByVal rows As IEnumerable(Of XElement),
                                                 ByVal make As Func(Of XElement, List(Of String), T)) As IResponse
            Dim rets As New L()
            For Each row As XElement In rows
                rets.Items.Add(make(row, IncludeRetElementList.Names))
            Next
            If rets.Count = 0 Then Return New IResponse(1, kind, Nothing)
            Return New IResponse(0, kind, rets)
        End Function
    End Class

    Public Class IAccountQuery
        Inherits QueryBase
        Public ReadOnly Property ORAccountListQuery As New ListFilter()

        Friend Overrides Function Answer(ByVal company As XElement) As IResponse
            Return Respond(Of IAccountRet, IAccountRetList)(ENResponseType.rtAccountQueryRs, company.Elements("Account").Where(AddressOf ORAccountListQuery.Keeps),
                           Function(r, inc) New IAccountRet(r, inc))
        End Function
    End Class

    Public Class IClassQuery
        Inherits QueryBase
        Public ReadOnly Property ORListQuery As New ListFilter()

        Friend Overrides Function Answer(ByVal company As XElement) As IResponse
            Return Respond(Of IClassRet, IClassRetList)(ENResponseType.rtClassQueryRs, company.Elements("Class").Where(AddressOf ORListQuery.Keeps),
                           Function(r, inc) New IClassRet(r, inc))
        End Function
    End Class

    Public Class IEntityQuery
        Inherits QueryBase

        Friend Overrides Function Answer(ByVal company As XElement) As IResponse
            Return Respond(Of IOREntityRet, IOREntityRetList)(ENResponseType.rtEntityQueryRs, company.Elements().Where(Function(r) IOREntityRet.Kinds.Contains(r.Name.LocalName)),
                           Function(r, inc) New IOREntityRet(r, inc))
        End Function
    End Class

    Public Class IItemQuery
        Inherits QueryBase

        Friend Overrides Function Answer(ByVal company As XElement) As IResponse
            Return Respond(Of IORItemRet, IORItemRetList)(ENResponseType.rtItemQueryRs, company.Elements().Where(Function(r) IORItemRet.Kinds.Contains(r.Name.LocalName)),
                           Function(r, inc) New IORItemRet(r, inc))
        End Function
    End Class

    ' FullNameWithChildren of the account, class, entity and item filters: the name itself or any
    ' "Name:Sub" below it.
    Public Class NameFilter
        Public ReadOnly Property FullNameWithChildren As New ValueHolder(Of String)

        Public ReadOnly Property ORTransactionAccountFilter As NameFilter
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ORTransactionClassFilter As NameFilter
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ORTransactionEntityFilter As NameFilter
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ORTransactionItemFilter As NameFilter
            Get
                Return Me
            End Get
        End Property

        Friend Function Keeps(ByVal name As String) As Boolean
            If Not FullNameWithChildren.IsSet Then Return True
            name = If(name, "")
            Dim wanted As String = FullNameWithChildren.GetValue
            Return name = wanted OrElse name.StartsWith(wanted & ":")
        End Function
    End Class

    ' TransactionDateRangeFilter.ORTransactionDateRangeFilter.TxnDateRange.
    Public Class DateRangeFilter
        Public ReadOnly Property FromTxnDate As New ValueHolder(Of Date)
        Public ReadOnly Property ToTxnDate As New ValueHolder(Of Date)

        Public ReadOnly Property ORTransactionDateRangeFilter As DateRangeFilter
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property TxnDateRange As DateRangeFilter
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Class TypeFilter
        Public ReadOnly Property TxnTypeFilterList As New List(Of ENTxnTypeFilter)
    End Class

    Public Class TransactionFilter
        Public ReadOnly Property TransactionDetailLevelFilter As New ValueHolder(Of ENTransactionDetailLevelFilter)
        Public ReadOnly Property TransactionDateRangeFilter As New DateRangeFilter()
        Public ReadOnly Property TransactionTypeFilter As New TypeFilter()
        Public ReadOnly Property TransactionAccountFilter As New NameFilter()
        Public ReadOnly Property TransactionClassFilter As New NameFilter()
        Public ReadOnly Property TransactionEntityFilter As New NameFilter()
        Public ReadOnly Property TransactionItemFilter As New NameFilter()

        Friend Function Keeps(ByVal txn As XElement) As Boolean
            Dim range As DateRangeFilter = TransactionDateRangeFilter
            Dim txnDate As Date = ParseDate(CStr(txn.Attribute("TxnDate")))
            If range.FromTxnDate.IsSet AndAlso txnDate < range.FromTxnDate.GetValue.Date Then Return False
            If range.ToTxnDate.IsSet AndAlso txnDate > range.ToTxnDate.GetValue.Date Then Return False
            Dim types As List(Of ENTxnTypeFilter) = TransactionTypeFilter.TxnTypeFilterList
            If types.Count > 0 AndAlso Not types.Contains(ENTxnTypeFilter.ttfAll) AndAlso
               Not types.Any(Function(t) t.ToString() = "ttf" & CStr(txn.Attribute("TxnType"))) Then Return False
            Return TransactionAccountFilter.Keeps(CStr(txn.Attribute("AccountRef"))) AndAlso
                   TransactionClassFilter.Keeps(CStr(txn.Attribute("ClassRef"))) AndAlso
                   TransactionEntityFilter.Keeps(CStr(txn.Attribute("EntityRef"))) AndAlso
                   TransactionItemFilter.Keeps(CStr(txn.Attribute("ItemRef")))
        End Function
    End Class

    Public Class TransactionQueryOr
        Public ReadOnly Property TransactionFilter As New TransactionFilter()
    End Class

    Public Class ITransactionQuery
        Inherits QueryBase
        Public ReadOnly Property ORTransactionQuery As New TransactionQueryOr()

        Friend Overrides Function Answer(ByVal company As XElement) As IResponse
            Return Respond(Of ITransactionRet, ITransactionRetList)(ENResponseType.rtTxnQueryRs, company.Elements("Transaction").Where(AddressOf ORTransactionQuery.TransactionFilter.Keeps),
                           Function(r, inc) New ITransactionRet(r, inc))
        End Function
    End Class

#End Region

#Region "Responses"

    Public Class IMsgSetResponse
        Public ReadOnly Property ResponseList As IResponseList

        Friend Sub New(ByVal list As IResponseList)
            ResponseList = list
        End Sub
    End Class

    Public Class IResponseList
        Private ReadOnly items As List(Of IResponse)

        Friend Sub New(ByVal responses As List(Of IResponse))
            items = responses
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Function GetAt(ByVal index As Integer) As IResponse
            Return items(index)
        End Function
    End Class

    Public Class IResponseType
        Inherits ValueHolder(Of ENResponseType)

        Friend Sub New(ByVal kind As ENResponseType)
            MyBase.New(kind)
        End Sub
    End Class

    Public Class IResponse
        Public ReadOnly Property StatusCode As Integer
        Public ReadOnly Property Type As IResponseType
        ' The Ret list of the query, Nothing when the status is not 0.
        Public ReadOnly Property Detail As Object

        Friend Sub New(ByVal status As Integer, ByVal kind As ENResponseType, ByVal list As Object)
            StatusCode = status
            Type = New IResponseType(kind)
            Detail = list
        End Sub
    End Class

    Public Class RetList(Of T)
        Friend ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Function GetAt(ByVal index As Integer) As T
            Return items(index)
        End Function
    End Class

    Public Class IAccountRetList
        Inherits RetList(Of IAccountRet)
    End Class

    Public Class IClassRetList
        Inherits RetList(Of IClassRet)
    End Class

    Public Class IOREntityRetList
        Inherits RetList(Of IOREntityRet)
    End Class

    Public Class IORItemRetList
        Inherits RetList(Of IORItemRet)
    End Class

    Public Class ITransactionRetList
        Inherits RetList(Of ITransactionRet)
    End Class

    ' One record of the company file. A field comes back only when the query's
    ' IncludeRetElementList names it (or names nothing); otherwise it is Nothing.
    Public Class RetBase
        Protected ReadOnly Row As XElement
        Private ReadOnly Include As List(Of String)

        Friend Sub New(ByVal record As XElement, ByVal includeList As List(Of String))
            Row = record
            Include = includeList
        End Sub

        Protected Function Field(ByVal name As String) As ValueHolder(Of String)
            Dim value As XAttribute = Row.Attribute(name)
            If value Is Nothing OrElse (Include.Count > 0 AndAlso Not Include.Contains(name)) Then Return Nothing
            Return New ValueHolder(Of String)(value.Value)
        End Function
    End Class

    Public Class ListRet
        Inherits RetBase

        Friend Sub New(ByVal record As XElement, ByVal includeList As List(Of String))
            MyBase.New(record, includeList)
        End Sub

        Public ReadOnly Property ListID As ValueHolder(Of String)
            Get
                Return Field("ListID")
            End Get
        End Property

        Public ReadOnly Property FullName As ValueHolder(Of String)
            Get
                Return Field("FullName")
            End Get
        End Property

        Public ReadOnly Property Name As ValueHolder(Of String)
            Get
                Return Field("Name")
            End Get
        End Property

        ' The record itself when it is of the given kind (its element name), else Nothing.
        Protected Function OfKind(ByVal kind As String) As ListRet
            Return If(Row.Name.LocalName = kind, Me, Nothing)
        End Function
    End Class

    Public Class IAccountRet
        Inherits ListRet

        Friend Sub New(ByVal record As XElement, ByVal includeList As List(Of String))
            MyBase.New(record, includeList)
        End Sub
    End Class

    Public Class IClassRet
        Inherits ListRet

        Friend Sub New(ByVal record As XElement, ByVal includeList As List(Of String))
            MyBase.New(record, includeList)
        End Sub
    End Class

    Public Class IOREntityRet
        Inherits ListRet
        Friend Shared ReadOnly Kinds() As String = {"Customer", "Employee", "OtherName", "Vendor"}

        Friend Sub New(ByVal record As XElement, ByVal includeList As List(Of String))
            MyBase.New(record, includeList)
        End Sub

        Public ReadOnly Property CustomerRet As ListRet
            Get
                Return OfKind("Customer")
            End Get
        End Property

        Public ReadOnly Property EmployeeRet As ListRet
            Get
                Return OfKind("Employee")
            End Get
        End Property

        Public ReadOnly Property OtherNameRet As ListRet
            Get
                Return OfKind("OtherName")
            End Get
        End Property

        Public ReadOnly Property VendorRet As ListRet
            Get
                Return OfKind("Vendor")
            End Get
        End Property
    End Class

    Public Class IORItemRet
        Inherits ListRet
        Friend Shared ReadOnly Kinds() As String = {"ItemDiscount", "ItemFixedAsset", "ItemGroup", "ItemInventoryAssembly",
            "ItemInventory", "ItemNonInventory", "ItemOtherCharge", "ItemPayment", "ItemSalesTaxGroup", "ItemSalesTax",
            "ItemService", "ItemSubtotal"}

        Friend Sub New(ByVal record As XElement, ByVal includeList As List(Of String))
            MyBase.New(record, includeList)
        End Sub

        Public ReadOnly Property ItemDiscountRet As ListRet
            Get
                Return OfKind("ItemDiscount")
            End Get
        End Property

        Public ReadOnly Property ItemFixedAssetRet As ListRet
            Get
                Return OfKind("ItemFixedAsset")
            End Get
        End Property

        Public ReadOnly Property ItemGroupRet As ListRet
            Get
                Return OfKind("ItemGroup")
            End Get
        End Property

        Public ReadOnly Property ItemInventoryAssemblyRet As ListRet
            Get
                Return OfKind("ItemInventoryAssembly")
            End Get
        End Property

        Public ReadOnly Property ItemInventoryRet As ListRet
            Get
                Return OfKind("ItemInventory")
            End Get
        End Property

        Public ReadOnly Property ItemNonInventoryRet As ListRet
            Get
                Return OfKind("ItemNonInventory")
            End Get
        End Property

        Public ReadOnly Property ItemOtherChargeRet As ListRet
            Get
                Return OfKind("ItemOtherCharge")
            End Get
        End Property

        Public ReadOnly Property ItemPaymentRet As ListRet
            Get
                Return OfKind("ItemPayment")
            End Get
        End Property

        Public ReadOnly Property ItemSalesTaxGroupRet As ListRet
            Get
                Return OfKind("ItemSalesTaxGroup")
            End Get
        End Property

        Public ReadOnly Property ItemSalesTaxRet As ListRet
            Get
                Return OfKind("ItemSalesTax")
            End Get
        End Property

        Public ReadOnly Property ItemServiceRet As ListRet
            Get
                Return OfKind("ItemService")
            End Get
        End Property

        Public ReadOnly Property ItemSubtotalRet As ListRet
            Get
                Return OfKind("ItemSubtotal")
            End Get
        End Property
    End Class

    ' A reference to a list record (EntityRef, AccountRef): its FullName.
    Public Class RefRet
        Public ReadOnly Property FullName As ValueHolder(Of String)

        Friend Sub New(ByVal name As ValueHolder(Of String))
            FullName = name
        End Sub
    End Class

    Public Class ITransactionRet
        Inherits RetBase

        Friend Sub New(ByVal record As XElement, ByVal includeList As List(Of String))
            MyBase.New(record, includeList)
        End Sub

        Public ReadOnly Property TxnID As ValueHolder(Of String)
            Get
                Return Field("TxnID")
            End Get
        End Property

        Public ReadOnly Property TxnDate As ValueHolder(Of Date)
            Get
                Dim value As ValueHolder(Of String) = Field("TxnDate")
                Return If(value Is Nothing, Nothing, New ValueHolder(Of Date)(ParseDate(value.GetValue)))
            End Get
        End Property

        Public ReadOnly Property EntityRef As RefRet
            Get
                Return Ref("EntityRef")
            End Get
        End Property

        Public ReadOnly Property AccountRef As RefRet
            Get
                Return Ref("AccountRef")
            End Get
        End Property

        Public ReadOnly Property Amount As ValueHolder(Of String)
            Get
                Return Field("Amount")
            End Get
        End Property

        Public ReadOnly Property Memo As ValueHolder(Of String)
            Get
                Return Field("Memo")
            End Get
        End Property

        Private Function Ref(ByVal name As String) As RefRet
            Dim value As ValueHolder(Of String) = Field(name)
            Return If(value Is Nothing, Nothing, New RefRet(value))
        End Function
    End Class

#End Region

    Friend Module CompanyFile
        ' Dates in the company file are written yyyy-MM-dd.
        Friend Function ParseDate(ByVal text As String) As Date
            Return Date.ParseExact(text, "yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function
    End Module
End Namespace
