' Defines the object tree for a cash point closing, with snake_case field names matching the keys
' Json.NET writes by default when the tree is serialized. jt_Taxonomie wraps one
' jt_Cash_Point_Closing. That closing carries a head with company, location and register data, TSE
' module data, a cash statement of business cases and payments, and a list of transactions. Each
' transaction has its own head, data lines and signing data. Fields created with New serialize as
' empty objects or arrays, while fields left Nothing come out as null under default settings.
' Renaming a field changes its output key.
Imports Newtonsoft.Json
Public Class jt_Taxonomie

    Public cash_point_closing As New jt_Cash_Point_Closing

End Class

#Region "vat taxonomy"

    ''' <summary>
    ''' Inherits id, percentage and description and adds PosBillKey and PosBillKeyID, which a
    ''' default serializer would also write if an instance sits in vat_definitions.
    ''' </summary>
    Public Class clsVatTaxonomie
        Inherits ResiGo.jt_vat_definitions
        Public PosBillKey As Boolean = False
        Public PosBillKeyID As String = ""

    End Class
#End Region

#Region "Aggregate for Cash Point Closing"


    ''' <summary>
    ''' head, security, cash_statement and transactions are created here, so callers fill nested
    ''' members without creating them first.
    ''' </summary>
    Public Class jt_Cash_Point_Closing

        Public number As Integer = 0
        Public taxonomy_version As String = ""
        Public head As New jt_head
        Public security As New jt_SecurityTSE_ModuleMain
        Public cash_statement As New jt_cash_statement
        Public transactions As New List(Of jt_transactions)

    End Class

    Public Class jt_custom_field_definitions

        Public description As String = ""

    End Class

    Public Class jt_custom_field_name

        Public description As String = ""

    End Class

    Public Class jt_head

        Public creation_date As String = ""
        ''' <summary>
        ''' Nothing rather than "" like creation_date, so it is written as null until set.
        ''' </summary>
        Public business_date As String = Nothing
        ''' <summary>
        ''' Ids are strings with the default "0", not numbers.
        ''' </summary>
        Public first_id As String = "0"
        Public last_id As String = "0"
        Public company As New jt_company

    End Class


    ''' <summary>
    ''' company and location each get their own jt_address instance, so changing one address leaves
    ''' the other alone.
    ''' </summary>
    Public Class jt_company

        Public name As String = ""
        Public address As New jt_address
        Public tax_number As String = ""
        Public vat_id_number As String = ""
        Public location As New jt_location

    End Class

    Public Class jt_address

        Public street As String = ""
        Public postal_code As String = ""
        Public city As String = ""
        Public country_code As String = ""

    End Class


    Public Class jt_location

        Public name As String = ""
        Public address As New jt_address
        Public tax_number As String = ""
        Public vat_id_number As String = ""
        Public cash_register As New jt_cash_register


    End Class

    Public Class jt_cash_register

        Public id As String = ""
        Public brand As String = ""
        Public model As String = ""
        Public serial_number As String = ""
        Public software As New jt_software
        ''' <summary>
        ''' The lists start empty, but a new jt_slaves has every field Nothing, including software,
        ''' which must be assigned before its brand or version can be set.
        ''' </summary>
        Public slaves As New List(Of jt_slaves)
        Public purchaser_agencies As New List(Of jt_purchaser_agencies)
        Public vat_definitions As New List(Of jt_vat_definitions)
        Public processing_flags As New jt_processing_flags
        Public base_currency_code As String = ""

    End Class

    Public Class jt_software

        Public brand As String = ""
        Public version As String = ""

    End Class


    Public Class jt_slaves

        Public slave_id As String
        Public brand As String
        Public model As String
        Public serial_number As String
        Public software As jt_software

    End Class

    Public Class jt_custom_fields

        Public custom_field_name As String = ""

    End Class

    ''' <summary>
    ''' id is an Integer and defaults to 0; only address is created, and the other fields start as
    ''' Nothing.
    ''' </summary>
    Public Class jt_purchaser_agencies

        Public id As Integer
        Public name As String
        Public address As New jt_address
        Public tax_number As String
        Public vat_id_number As String


    End Class

    ''' <summary>
    ''' Base of clsVatTaxonomie; percentage is Decimal, so values such as 19 or 7 stay exact.
    ''' </summary>
    Public Class jt_vat_definitions

        Public id As Integer
        Public percentage As Decimal
        Public description As String

    End Class

    Public Class jt_processing_flags
        ''' <summary>
        ''' The JSON key is this German field name, unlike the snake_case keys elsewhere.
        ''' </summary>
        Public UmsatzsteuerNichtErmittelbar As Boolean = False
    End Class

    Public Class jt_cash_statement

        ''' <summary>
        ''' Closing-level totals: business cases with their per-id amounts, and the payment
        ''' breakdown.
        ''' </summary>
        Public business_cases As New List(Of jt_business_cases)
        Public payment As New jt_payment

    End Class

    Public Class jt_business_cases

        Public type As String
        Public name As String
        Public amounts_per_vat_id As New List(Of jt_amounts_per_vat_id)
    End Class

    ''' <summary>
    ''' Three Decimal amounts per id, so sums of many lines do not drift by binary rounding.
    ''' </summary>
    Public Class jt_amounts_per_vat_id
        Public id As Integer
        Public incl_vat As Decimal
        Public excl_vat As Decimal
        Public vat As Decimal

    End Class

    Public Class jt_payment

        Public full_amount As Decimal
        Public cash_amount As Decimal
        Public cash_amounts_by_currency As New List(Of jt_cash_amounts_by_currency)
        Public payment_types As New List(Of jt_payment_types)

    End Class

    Public Class jt_cash_amounts_by_currency

        Public currency_code As String
        Public amount As Decimal

    End Class

    Public Class jt_payment_types

        Public name As String
        Public type As String
        Public amount As Decimal

    End Class

    ''' <summary>
    ''' All three parts are created per transaction, so head, data and security can be filled
    ''' directly.
    ''' </summary>
    Public Class jt_transactions

        Public head As New jt_head_transaction
        Public data As New jt_data_transaction
        Public security As New jt_SecurityTSE_Module_TransactionMain

    End Class

    Public Class jt_head_transaction

        Public type As String
        Public closing_cash_register As New jt_closing_cash_register
        Public storno As Boolean
        Public id As String
        Public number As Integer
        Public timestamp_start As String
        Public timestamp_end As String
        Public user As New jt_user
        Public buyer As New jt_buyer
        ''' <summary>
        ''' allocation_groups and references are not created here; they stay Nothing (null) until a
        ''' list is assigned, and Add on them before that throws NullReferenceException.
        ''' </summary>
        Public allocation_groups As List(Of String)
        Public references As List(Of jt_lines_references)
        Public name As String = Nothing

    End Class

    Public Class jt_closing_cash_register

        Public id As String

    End Class

    Public Class jt_user

        Public id As String
        Public name As String

    End Class

    Public Class jt_buyer

        Public name As String
        Public id As String
        Public type As String

    End Class

    Public Class jt_data_transaction

        ''' <summary>
        ''' Decimal total of the transaction, alongside the per-payment and per-id breakdowns below.
        ''' </summary>
        Public full_amount_incl_vat As Decimal 'Decimal
        Public payment_types As New List(Of jt_payment_types_transactions)
        Public amounts_per_vat_id As New List(Of jt_amounts_per_vat_id)
        Public lines As New List(Of jt_lines)
    End Class

    Public Class jt_payment_types_transactions

        Public name As String
        Public type As String
        Public currency_code As String
        Public foreign_amount As Decimal 'Decimal
        Public amount As Decimal

    End Class

    Public Class jt_lines

        ''' <summary>
        ''' String rather than Integer, so the line number is written as a quoted value.
        ''' </summary>
        Public line_number As String       'Int Bug weil von 3.B nach Test-App Glied jt_lines das 1. Element, das sollte aber lines_number sein.
        Public source_cash_register As New jt_source_cash_register
        Public business_case As New jt_business_case
        Public in_house As Boolean
        Public storno As Boolean
        Public external_invoice_number As String
        Public text As String
        ''' <summary>
        ''' Each line gets its own jt_item and business case, so lines never share nested objects.
        ''' </summary>
        Public item As New jt_item
        Public voucher_id As String

    End Class

    Public Class jt_lines_references

        Public type As String
        Public name As String
        ''' <summary>
        ''' The brackets escape the VB keyword Date; the key is written as "date".
        ''' </summary>
        Public [date] As String
        Public id As String
        Public cash_point_closing As Integer
        Public cash_register_id As String

    End Class

    Public Class jt_source_cash_register

        Public slave_id As String

    End Class

    Public Class jt_business_case

        Public type As String
        Public name As String
        ''' <summary>
        ''' Uses the narrower per-id type, so business case amounts carry only id and incl_vat.
        ''' </summary>
        Public amounts_per_vat_id As New List(Of jt_amounts_per_vat_id_business_case)

    End Class

    Public Class jt_amounts_per_vat_id_business_case        'Name erweitert
        Public id As Integer
        Public incl_vat As Decimal

    End Class

    Public Class jt_item

        Public number As String
        ''' <summary>
        ''' Integer, so fractional quantities cannot be held here; rounding happens wherever the
        ''' caller assigns it.
        ''' </summary>
        Public quantity As Integer          'Decimal: Stk. im gewerbe, Nachkommastelle im Privatbereich
        Public quantity_factor As Integer   'Nur 2er Potenz
        Public quantity_measure As String
        Public group_id As String
        Public group_name As String
        Public price_per_unit As Decimal
        ''' <summary>
        ''' Base, discount and extra amounts are separate classes of the same shape, each holding an
        ''' id and an incl_vat amount.
        ''' </summary>
        Public base_amounts_per_vat_id As New List(Of jt_base_amounts_per_vat_id)
        Public discounts_per_vat_id As New List(Of jt_discounts_per_vat_id)
        Public extra_amounts_per_vat_id As New List(Of jt_extra_amounts_per_vat_id)
    End Class

    Public Class jt_base_amounts_per_vat_id
        Public id As Integer
        Public incl_vat As Decimal
    End Class

    Public Class jt_discounts_per_vat_id
        Public id As Integer
        Public incl_vat As Decimal
    End Class

    Public Class jt_extra_amounts_per_vat_id
        Public id As Integer
        Public incl_vat As Decimal
    End Class

    ''' <summary>
    ''' Unlike jt_item, carries a name and its own list of the full three-amount per-id type.
    ''' </summary>
    Public Class jt_sub_items

        Public number As String
        Public name As String
        Public quantity As Integer          'Decimal: Stk. im gewerbe, Nachkommastelle im Privatbereich
        Public quantity_factor As Integer   'Nur 2er Potenz
        Public quantity_measure As String
        Public group_id As String
        Public group_name As String
        Public amounts_per_vat_id As New List(Of jt_amounts_per_vat_id)

    End Class

#End Region


#Region "TSE-Module"

    ''' <summary>
    ''' Closing-level security wraps one tse object holding the list of modules.
    ''' </summary>
    Public Class jt_SecurityTSE_ModuleMain

        Public tse As New jt_SecurityTSE_ModuleMainTSEs

    End Class

    Public Class jt_SecurityTSE_ModuleMainTSEs

        Public modules As New List(Of jt_SecurityTSE_Module)
        ''' <summary>
        ''' Nothing, so it is written as null until set, like the module strings below.
        ''' </summary>
        Public process_data_encoding As String = Nothing

    End Class

    Public Class jt_SecurityTSE_Module

        Public id As Integer = 0
        Public serial_number As String = Nothing
        Public signature_algorithm As String = Nothing
        Public log_time_format As String = Nothing
        ''' <summary>
        ''' The brackets only escape the name; the key is "certificate".
        ''' </summary>
        Public [certificate] As String = Nothing


    End Class
#End Region


#Region "TSE-Module in Transaktion"
    ''' <summary>
    ''' Transaction-level signing data; module_id and transaction_number default to 0.
    ''' </summary>
    Public Class jt_SecurityTSE_Module_TransactionMain

        Public tse As New jt_SecurityTSE_Module_TransactionMainTSE

    End Class

    Public Class jt_SecurityTSE_Module_TransactionMainTSE

        Public module_id As Integer = 0
        Public transaction_number As Integer = 0
        ''' <summary>
        ''' Start and finish are created here, so their logtime fields can be set directly.
        ''' </summary>
        Public start_transaction As New jt_SecurityTSE_Module_Transaction_Start
        Public finish_transaction As New jt_SecurityTSE_Module_Transaction_Finish

    End Class

    Public Class jt_SecurityTSE_Module_Transaction_Start

        Public logtime As String = Nothing

    End Class

    Public Class jt_SecurityTSE_Module_Transaction_Finish

        Public logtime As String = Nothing
        Public process_type As String = Nothing
        ''' <summary>
        ''' signature_counter defaults to 0 and signature to Nothing until the finish data is filled
        ''' in.
        ''' </summary>
        Public signature_counter As Integer = 0
        Public [signature] As String = Nothing

    End Class

#End Region
