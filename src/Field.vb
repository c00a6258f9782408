''' <summary>
''' Holds the fill of a shield's field, which starts as a plain Gules tincture and can have its fill
''' type and tinctures replaced together.
''' </summary>
Public Class Field
    Private FieldFill As ChargeFill

    Public Sub New()
        FieldFill = New ChargeFill()
        FieldFill.FillType = ChargeFill.FillTypes.Tincture
        FieldFill.TinctureValue1 = ChargeFill.BaseTinctures.Gules
    End Sub

    Public Sub SetFillType(ByVal fillType As ChargeFill.FillTypes, ByVal tincture1 As ChargeFill.BaseTinctures, Optional ByVal tincture2 As ChargeFill.BaseTinctures = ChargeFill.BaseTinctures.Sable)
        FieldFill.FillType = fillType
        FieldFill.TinctureValue1 = tincture1
        ' When no second tincture is passed it is reset to Sable, so every call overwrites both
        ' tinctures.
        FieldFill.TinctureValue2 = tincture2 'just to clear it out and make things simpler
    End Sub

    Public ReadOnly Property Fill() As ChargeFill
        Get
            Return FieldFill
        End Get
    End Property

End Class
