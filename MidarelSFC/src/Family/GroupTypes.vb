Namespace Family
    ''' <summary>
    ''' グループ区分（室内機ファミリー）
    ''' </summary>
    ''' <remarks>The group type of an indoor unit row of the templates: 0 a parent without children,
    ''' 1 a parent with children, 2 a child unit.</remarks>
    Public Enum GroupTypes
        ''' <summary>親機（子機なし）</summary>
        BlowComplex = 0
        ''' <summary>親機（子機あり）</summary>
        Multi = 1
        ''' <summary>子機</summary>
        InterlockOrSingle = 2
    End Enum
End Namespace
