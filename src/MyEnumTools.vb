Namespace Global.MyEnumTools.EnumSQL

    ''' <summary>
    ''' The comparison a control's WhereText is filtered with. EQ is another name for Equal.
    ''' </summary>
    Public Enum WhereOperatorType
        Equal
        EQ = Equal
    End Enum
End Namespace
