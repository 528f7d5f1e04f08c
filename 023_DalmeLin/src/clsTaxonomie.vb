''' <summary>
''' Plain data classes describe one cash-register closing as a nested tree. jt_Taxonomie holds a
''' jt_Cash_Point_Closing, whose head names the company, location and register, and whose
''' cash_statement totals business cases and payments. Its transactions list carries each
''' transaction's head, data and security parts. Most nested objects and lists are created together
''' with their owner, so a caller can fill the tree by assignment and Add without building
''' intermediate objects first. The classes hold no logic, and all their fields are public.
''' </summary>
Public Class jt_Taxonomie
    Public cash_point_closing As New jt_Cash_Point_Closing
End Class

''' <summary>
''' Extends a VAT definition with whether it is tied to a POS bill key and which one. Both start as
''' off and empty.
''' </summary>
Public Class clsVatTaxonomie : Inherits jt_vat_definitions
    Public PosBillKey As Boolean = False
    Public PosBillKeyID As String = ""
End Class

Public Class jt_Cash_Point_Closing
    Public number As Int32 = 0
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
    ''' Unlike the other string fields here, business_date starts as Nothing rather than empty text.
    ''' </summary>
    Public business_date As String = Nothing
    ''' <summary>
    ''' first_id and last_id start at "0", so an untouched head reports a zero range.
    ''' </summary>
    Public first_id As String = "0"
    Public last_id As String = "0"
    Public company As New jt_company
End Class

Public Class jt_company
    Public name As String = ""
    Public address As New jt_address
    Public tax_number As String = "" '(optional)
    Public vat_id_number As String = ""

    Public location As New jt_location
End Class

Public Class jt_address
    Public street As String = "" 'enthält die Adresse
    Public postal_code As String = "" 'Postleitzahl
    Public city As String = "" 'Ort
    Public country_code As String = ""

End Class

Public Class jt_location
    Public name As String = "" 'Kasse 1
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
    ''' The slave, agency and VAT lists of the register are created empty, ready for Add.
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
    ''' <summary>
    ''' software is not created here, so it is Nothing until assigned, unlike
    ''' jt_cash_register.software.
    ''' </summary>
    Public software As jt_software
End Class

Public Class jt_custom_fields
    Public custom_field_name As String = ""
End Class

Public Class jt_purchaser_agencies
    Public id As Int32
    Public name As String
    Public address As New jt_address
    Public tax_number As String
    Public vat_id_number As String
End Class

Public Class jt_vat_definitions
    Public id As Int32
    Public percentage As Decimal
    Public description As String
End Class

Public Class jt_processing_flags
    ''' <summary>
    ''' The only processing flag, False by default.
    ''' </summary>
    Public UmsatzsteuerNichtErmittelbar As Boolean = False
End Class

Public Class jt_cash_statement
    Public business_cases As New List(Of jt_business_cases)
    Public payment As New jt_payment

End Class

Public Class jt_business_cases
    Public type As String
    Public name As String
    ''' <summary>
    ''' Each business case holds its own list of per-VAT-id amounts, created empty.
    ''' </summary>
    Public amounts_per_vat_id As New List(Of jt_amounts_per_vat_id)
End Class

Public Class jt_amounts_per_vat_id
    Public id As Int32
    Public incl_vat As Decimal
    Public excl_vat As Decimal
    ''' <summary>
    ''' incl_vat, excl_vat and vat are stored separately, and nothing in this class keeps them
    ''' consistent.
    ''' </summary>
    Public vat As Decimal
End Class

Public Class jt_payment
    Public full_amount As Decimal
    Public cash_amount As Decimal
    Public cash_amounts_by_currency As New List(Of jt_cash_amounts_by_currency)
    Public payment_types As New List(Of jt_payment_types)
End Class

Public Class jt_cash_amounts_by_currency
    Public currency_code As String 'ISO 4217
    Public amount As Decimal
End Class

Public Class jt_payment_types
    Public name As String 'Coupon
    Public type As String 'Voucher
    Public amount As Decimal
End Class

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
    Public number As Int32
    Public timestamp_start As String
    Public timestamp_end As String
    Public user As New jt_user
    Public buyer As New jt_buyer
    ''' <summary>
    ''' allocation_groups and references are not created, so they stay Nothing until a caller
    ''' assigns a list, and adding to them before that fails.
    ''' </summary>
    Public allocation_groups As List(Of String)
    Public references As List(Of jt_lines_references)
    ''' <summary>
    ''' name starts as Nothing.
    ''' </summary>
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
    Public id As String 'Hotelgast-Nummer
    Public type As String 'Gast
End Class

Public Class jt_data_transaction
    Public full_amount_incl_vat As Decimal
    Public payment_types As New List(Of jt_payment_types_transactions)
    Public amounts_per_vat_id As New List(Of jt_amounts_per_vat_id)
    Public lines As New List(Of jt_lines)
End Class

Public Class jt_payment_types_transactions
    Public name As String 'Visa oder Master oder Quittungssteuer
    Public type As String 'Voucher, Other
    Public currency_code As String
    ''' <summary>
    ''' Holds a foreign amount next to amount, with currency_code alongside.
    ''' </summary>
    Public foreign_amount As Decimal
    Public amount As Decimal
End Class
