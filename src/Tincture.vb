''' <summary>
''' Groups the heraldic tincture enumerations for metals, colours and furs, with TinctureTypes
''' naming which of those groups applies, or None.
''' </summary>
Public Class Tincture

    Public Enum TinctureMetals
        Gold
        Argent
    End Enum

    Public Enum TinctureColours
        Sable
        Gules
        Azure
        Vert
        Purpure
        Tenne
        Sanguine
        Murrey
    End Enum

    Public Enum TinctureFurs
        Ermine
        Ermines
        Erminois
        Potent
        CounterPotent
        Vair
    End Enum

    Public Enum TinctureTypes
        None
        Color
        Metal
        Fur
    End Enum
End Class
