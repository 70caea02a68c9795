Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    <Serializable()> _
    Public Class LabelEffectSetting

        Public Property Effect As LabelEffect = LabelEffect.Halo
        ''' <summary>
        ''' Pixel offset of the shadow and emboss, and halo radius; DrawLabel raises values below 1
        ''' to 1.
        ''' </summary>
        Public Property Depth As Integer = 1
        Public Property EffectColor As Color = Color.White

    End Class

End Namespace
