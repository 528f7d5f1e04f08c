''' <summary>
''' Data holders for receipt lines: each line nests a source register, a business case with
''' per-VAT-id amounts, and an item whose base, discount and extra amounts are separate per-VAT-id
''' lists. Reference and sub-item shapes sit alongside, but no line field links to them.
''' </summary>
Public Class jt_lines
    Public line_number As String
    Public source_cash_register As New jt_source_cash_register
    Public business_case As New jt_business_case
    ''' <summary>
    ''' Booleans left unset read False, so a line is neither in-house nor storno unless set.
    ''' </summary>
    Public in_house As Boolean
    Public storno As Boolean
    Public external_invoice_number As String
    Public text As String
    Public item As New jt_item
    Public voucher_id As String
End Class

Public Class jt_lines_references
    Public type As String
    Public name As String
    ''' <summary>
    ''' Brackets let the reserved word Date serve as a field name; the value stays a plain string.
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
    Public amounts_per_vat_id As New List(Of jt_amounts_per_vat_id_business_case)
End Class

Public Class jt_amounts_per_vat_id_business_case
    Public id As Integer
    Public incl_vat As Decimal
End Class

Public Class jt_item
    Public number As String
    Public quantity As Integer
    Public quantity_factor As Integer
    Public quantity_measure As String
    Public group_id As String
    Public group_name As String
    Public price_per_unit As Decimal
    ''' <summary>
    ''' All three lists start empty rather than Nothing, so entries can be added straight away.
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

Public Class jt_sub_items
    Public number As String
    Public name As String
    Public quantity As Integer
    Public quantity_factor As Integer
    Public quantity_measure As String
    Public group_id As String
    Public group_name As String
    Public amounts_per_vat_id As New List(Of jt_amounts_per_vat_id)
End Class
