Imports System.Data.Common
Imports Npgsql

Namespace Global.Fennoren.Web.Util4TOPrint
    ''' <summary>
    ''' Reads a transfer-out for printing, as XML whose attributes are named as the print formats
    ''' read them. The transfer-out is named by printParams: FSCode (sending store), SCode
    ''' (receiving store), BSeries, gNumber and the date.
    ''' </summary>
    Public Class ToPrintHelper
        ''' <summary>
        ''' Both queries end with this filter, so they must use exactly these five parameter names,
        ''' which ReadXml always binds. In the detail query the join brings in transfer_out's
        ''' to_store_code and transfer_out_date, so detail lines are filtered by the same key.
        ''' </summary>
        Private Const TransferOutKey As String = " WHERE from_store_code = @FSCode AND to_store_code = @SCode" &
            " AND transaction_series = @BSeries AND transfer_out_number = @gNumber AND transfer_out_date = @date"

        ''' <summary>&lt;TransferOutCopy&gt;&lt;TransferOut .../&gt;&lt;/TransferOutCopy&gt;, an absent value leaving its attribute out.</summary>
        Public Shared Function GetGarmentTransferOutCopyHeader4Print(ByVal con As DbConnection, ByVal printParams As Hashtable, ByVal param1 As String, ByVal param2 As String) As String
            ' Quoted aliases keep the mixed-case attribute names, because PostgreSQL lowers
            ' unquoted ones. to_char sends the dates as text such as "02-Feb-2017". The date
            ' filter reads printParams("fDate").
            Return ReadXml(con, "SELECT bill_series AS ""BillSeries"", to_char(transfer_out_date, 'DD-Mon-YYYY') AS ""TransferOutDate""," &
                " transaction_validity AS ""TransactionValidity"", grand_total AS ""GrandTotal"", net_quantity AS ""NetQuantity""," &
                " accessable_value AS ""AccessableValue"", ttl_cenvat AS ""TtlCenVAT"", ttl_mrp_value AS ""TtlMRPValue""," &
                " discount_percentage AS ""DiscountPercentage"", discount_amount AS ""DiscountAmount"", tax_description AS ""TaxDescription""," &
                " ttl_tngst_amount AS ""TtlTNGSTAmount"", transport_name AS ""TransportName"", lr_number AS ""LRNumber""," &
                " to_char(lr_date, 'DD-Mon-YYYY') AS ""LRDate"", area_name AS ""AreaName"", doc_by AS ""DocBy"", bank_name AS ""BankName""," &
                " agent_name AS ""AgentName"", remarks AS ""Remarks"" FROM transfer_out" & TransferOutKey,
                printParams, printParams("fDate"), "TransferOutCopy", "TransferOut")
        End Function

        ''' <summary>&lt;TransferOutDetails&gt; with a &lt;TransferOutDetail .../&gt; a detail line, in line order.</summary>
        Public Shared Function GetGarmentTransferOutCopyDetail4Print(ByVal con As DbConnection, ByVal printParams As Hashtable, ByVal param1 As Integer, ByVal param2 As String, ByVal param3 As String) As String
            ' This query takes its date from printParams("gDate") while the header takes it from
            ' "fDate", so the caller must fill both keys. ORDER BY line_number keeps the XML in
            ' line order, and when no line matches, an empty root element comes back.
            Return ReadXml(con, "SELECT size_desc AS ""SizeDesc"", quantity AS ""Quantity"", mrp AS ""MRP""," &
                " alternate_product_codes AS ""AlternateProductCodes"", garment_type_desc AS ""GarmentTypeDesc""," &
                " chapter_number AS ""ChapterNumber"", product_description AS ""ProductDescription""" &
                " FROM transfer_out_detail JOIN transfer_out USING (from_store_code, transaction_series, transfer_out_number)" &
                TransferOutKey & " ORDER BY line_number", printParams, printParams("gDate"), "TransferOutDetails", "TransferOutDetail")
        End Function

        ''' <summary>
        ''' Builds one lineName element per result row under rootName, with one attribute per column
        ''' named by its alias. con must already be open, and this method neither opens nor closes
        ''' it.
        ''' </summary>
        Private Shared Function ReadXml(ByVal con As DbConnection, ByVal sql As String, ByVal printParams As Hashtable, ByVal transferOutDate As Object, ByVal rootName As String, ByVal lineName As String) As String
            Dim root As New XElement(rootName)
            Using cmd As New NpgsqlCommand(sql, con)
                For Each key As String In {"FSCode", "SCode", "BSeries", "gNumber"}
                    cmd.Parameters.AddWithValue(key, printParams(key))
                Next
                cmd.Parameters.AddWithValue("date", transferOutDate)
                Using reader As DbDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim line As New XElement(lineName)
                        For index As Integer = 0 To reader.FieldCount - 1
                            ' Passing Nothing to SetAttributeValue drops the attribute, so a NULL
                            ' column leaves no attribute rather than an empty one.
                            line.SetAttributeValue(reader.GetName(index), If(reader.IsDBNull(index), Nothing, reader.GetValue(index)))
                        Next
                        root.Add(line)
                    End While
                End Using
            End Using
            Return root.ToString()
        End Function
    End Class
End Namespace
