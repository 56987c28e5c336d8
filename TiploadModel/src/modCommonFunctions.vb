' Turns a pole type's data row into XML. SavePoleTypeData finds the row by code in the main pole
' table, falling back to the temporary table, then InsertDRintoXML makes one child element per
' column. Option Compare Text makes the checks against an empty name and "User Defined"
' case-insensitive.
Option Compare Text
Imports Structures
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.Rendering
Imports MigraDoc.DocumentObjectModel.Tables

Public Module modCommonFunctions

    Public Function SavePoleTypeData(PoleType1 As String, ByRef topElem As System.Xml.XmlElement, ByRef doc As System.Xml.XmlDocument) As System.Xml.XmlElement
        ' Elements are appended to a deep clone, so topElem itself is not changed.
        Dim pElem As System.Xml.XmlElement = topElem.Clone

        Dim drp() As System.Data.DataRow
        Dim dr2 As System.Data.DataRow
        Dim tbl As New System.Data.DataTable

        Try

            If PoleType1 <> "" And PoleType1 <> "User Defined" Then
                ' Single quotes are doubled so the code fits inside the filter's quoted literal.
                drp = Poles_table.Select("code='" & Replace(PoleType1, "'", "''") & "'")
                tbl = Poles_table
                ' tbl tracks the table that matched, so InsertDRintoXML reads that table's
                ' columns.
                If drp.Count < 1 Then
                    drp = Poles_table_temp.Select("code='" & Replace(PoleType1, "'", "''") & "'")
                    tbl = Poles_table_temp
                End If
                If drp.Count < 1 Then
                    Return Nothing
                Else

                    dr2 = drp(0)
                    pElem.AppendChild(TiploadModel.modCommonFunctions.InsertDRintoXML(dr2, tbl, doc, "poletype"))
                End If
            Else
                ' Nothing is returned for a blank or "User Defined" type, for a type found in
                ' neither table, and after a shown error.
                Return Nothing
            End If

            Return pElem

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function

    Friend Function InsertDRintoXML(ByVal dr As DataRow, tbl As DataTable, doc As System.Xml.XmlDocument, ByVal lbl As String) As System.Xml.XmlElement
        Dim retnode As System.Xml.XmlElement = doc.CreateElement(lbl)
        Dim colnam As String
        Try

            For j As Int16 = 0 To tbl.Columns.Count - 1

                colnam = tbl.Columns(j).ColumnName
                ' Spaces become underscores and percent signs are dropped so column names can
                ' serve as element names.
                colnam = colnam.Replace(" ", "_")
                colnam = colnam.Replace("%", "")
                Dim createddoc As System.Xml.XmlElement = doc.CreateElement(colnam)
                ' Concatenating with an empty string turns a DBNull cell into empty text.
                createddoc.InnerText = (dr(j) & "")
                retnode.AppendChild(createddoc)

            Next
            Return retnode
        Catch ex As Exception
            ' After showing the message, the function ends without a Return and so yields Nothing.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

End Module
