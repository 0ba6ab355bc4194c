' Plain data classes nested in cls_Retorno describe a service reply with two top-level parts: an
' errors array and a data object holding one slot per operation result. The classes carry no logic
' and hold values only through their settable properties. Members such as products,
' medicalPrescription and prescriber form a tree that is read from Rootobject downward.
Namespace FuncionalCardWS.JSON
Public Class cls_Retorno
    Public Class Rootobject
        ''' <summary>
        ''' Each entry carries its own message, locations, path and extensions, so one reply can
        ''' report several errors.
        ''' </summary>
        Public Property errors As [Error]()
        Public Property data As Data

    End Class
    Public Class Data

        ''' <summary>
        ''' The four slots are independent and nothing here ties them together, so a reader must
        ''' check which one is set.
        ''' </summary>
        Public Property createToken As Createtoken
        Public Property Sales_transaction As Sales_Transaction
        Public Property Sales_confirmPreAuthorizedSale As Sales_Confirmpreauthorizedsale
        Public Property Sales_updateInvoiceCode As Sales_updateInvoiceCode

    End Class
    Public Class [Error]
        Public Property message As String
        Public Property locations As Location()
        Public Property path As String()
        Public Property extensions As Extensions
    End Class
    Public Class Extensions
        Public Property category As String
        Public Property code As String
        ''' <summary>
        ''' Inside cls_Retorno the name Exception binds to the nested class below, not
        ''' System.Exception, so this holds only a message.
        ''' </summary>
        Public Property exception As Exception
    End Class
    Public Class [Exception]
        Public Property message As String
    End Class
    Public Class Location
        Public Property line As Integer
        Public Property column As Integer
    End Class

    Public Class Createtoken
        Public Property token As String
    End Class

    Public Class Sales_Transaction
        ''' <summary>
        ''' Nullable with Nothing as default, so a missing value stays distinct from a real zero or
        ''' date.
        ''' </summary>
        Public Property createdAt As Date? = Nothing
        Public Property authorizationID As String
        Public Property totalValue As Decimal? = Nothing
        Public Property moneyPaidValue As Decimal? = Nothing
        Public Property cardPaidValue As Decimal? = Nothing
        Public Property products As Product()
    End Class

    Public Class Sales_Confirmpreauthorizedsale
        ''' <summary>
        ''' Unlike in Sales_Transaction, this Date is not nullable, so when unset it holds Date's
        ''' default value.
        ''' </summary>
        Public Property createdAt As Date
        Public Property authorizationID As String
        Public Property totalValue As Decimal? = Nothing
        Public Property moneyPaidValue As Decimal? = Nothing
        Public Property cardPaidValue As Decimal? = Nothing
        Public Property cardBalance As Decimal? = Nothing
        Public Property products As Product()
        Public Property status As String
        Public Property statusCode As Integer
        Public Property statusMessage As String
        Public Property receipt As String

    End Class

    Public Class Sales_updateInvoiceCode
        Public Property status As String
        Public Property statusCode As Integer
        Public Property statusMessage As String
    End Class

    Public Class Product
        Public Property ean As String
        Public Property description As String
        Public Property maxConsumerPrice As Decimal
        Public Property unitPrice As Decimal
        Public Property quantity As Integer
        Public Property medicalPrescription As Medicalprescription
        ''' <summary>
        ''' This status belongs to each product and is kept apart from any sale-level status.
        ''' </summary>
        Public Property status As String
        Public Property statusCode As Integer
        Public Property statusMessage As String
    End Class

    Public Class Medicalprescription
        ''' <summary>
        ''' Kept as text; no date parsing happens here.
        ''' </summary>
        Public Property [date] As String
        Public Property quantity As Integer
        Public Property prescriber As Prescriber
    End Class

    Public Class Prescriber
        Public Property council As String
        Public Property registerNumber As Integer
        Public Property stateAbbr As String
    End Class
End Class
End Namespace
