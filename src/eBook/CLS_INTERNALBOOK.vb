Namespace eBook
    ''' <summary>
    ''' The internal book that stores the template header tabs (CLS_TEMPLATEENCPAGES.bookName_): its id
    ''' is DOCUMENTO.CVE_DOC, as CLS_INTERNALBOOKSTRUCT.getInternalBookId reads it, and its table names
    ''' are the internal_tables2 rows of that id, as CLS_TEMPLATEFILTERS reads its own.
    ''' </summary>
    Public NotInheritable Class CLS_INTERNALBOOK
        ''' <summary>Column of checkBookSql holding the tab table (enc_tablename).</summary>
        Public Const LNGNAME_field As String = "LNGNAME"
        ''' <summary>Column of checkBookSql holding the second table (det_tablename).</summary>
        Public Const DESCRIPTION_field As String = "DESCRIPTION"
        Public Const getCurrentIdSql As String = "SELECT CVE_DOC FROM DOCUMENTO WHERE ESTADO = 'ACTIVO' AND DESC_DOC = '" & CLS_TEMPLATEENCPAGES.bookName_ & "'"
        Public Const checkBookSql As String = "select it2_value as " & LNGNAME_field & ", (select it2_value from internal_tables2 where it2_it_id = (" & getCurrentIdSql & ") and it2_section = 'det_tablename') as " & DESCRIPTION_field &
            " from internal_tables2 where it2_it_id = (" & getCurrentIdSql & ") and it2_section = 'enc_tablename'"
    End Class

    ''' <summary>The column of an internal book row that records the user who wrote it last.</summary>
    Public NotInheritable Class CLS_USERREGISTER
        Public Const fieldname2_Name As String = "AUTHOR_INPUT"
    End Class

    ''' <summary>The columns of the template header tabs, as CLS_TemplateHeaderPageInfo.FieldName names them.</summary>
    Public NotInheritable Class CLS_TEMPLATEENCCONTROL
        Public Const fieldname1_Description As String = EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo.FieldName.PageDescription
        Public Const fieldname2_Name As String = EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo.FieldName.PageName
        Public Const fieldname3_Id As String = EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo.FieldName.Id
        Public Const fieldname4_Id As String = EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo.FieldName.TemplateId
        Public Const fieldname5_Order As String = EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo.FieldName.PageOrder
    End Class

    ''' <summary>The column of the internal book's second table that marks a row deleted (-4).</summary>
    Public NotInheritable Class CLS_INTERNALTEMPLATE
        Public Const MOD_field As String = "MOD"
    End Class
End Namespace
