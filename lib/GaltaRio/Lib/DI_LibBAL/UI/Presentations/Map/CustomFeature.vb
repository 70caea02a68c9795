Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>A custom feature layer: areas styled by the value of one field (classification, area,
    ''' indicator, unit, subgroup, time period or a metadata field). Saved as a .dif file.</summary>
    <Serializable()> _
    Public Class CustomFeature

        ''' <summary>The field that selects the features; the value indexes the criteria list.</summary>
        Public Enum FeatureField
            IC_GID = 0
            area_ID = 1
            Indicator_GID = 2
            unit_Gid = 3
            Subgroup_val_GNId = 4
            Time_Period = 5
            IND_CLS = 6
            MetadataField = 7
        End Enum

        ''' <summary>File name of the layer, with its .dif extension.</summary>
        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property FeatureType As FeatureField = FeatureField.IC_GID
        ''' <summary>The metadata field when FeatureType is MetadataField, else "".</summary>
        Public Property MetadataField As String = ""
        ''' <summary>Field value (key) to its FeatureInfo.</summary>
        Public Property FeatureCol As Hashtable = New Hashtable()

    End Class

End Namespace
