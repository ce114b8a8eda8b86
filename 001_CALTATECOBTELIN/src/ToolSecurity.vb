''' <summary>
''' Licence feature levels that reports, charts, tools and views ask for. A report is shown only
''' when License.FeatureLevel is at least its level. The other reports pass 0, 10 or 99 as plain
''' numbers; Normal is the 10 of the other contract cost reports in the same menu group.
''' </summary>
Public Class ToolSecurity

    Public Enum FeatureLevelEnum As Integer
        Normal = 10
    End Enum

End Class
