' Test helper: saved shields in the designer's own storage format, to start the designer on.
Public Module Saved

    ''' <summary>A saved shield: field azure and purpure, the division and partition codes, and the charges' XML.</summary>
    Public Function ShieldXml(ByVal division As Integer, Optional ByVal charges As String = "", Optional ByVal partition As Integer = 0) As String
        Return "<SHIELD><version number=""5"" /><field_colours>" &
            "<colour1 filltype=""0"" tinc1=""2"" tinc2=""0"" /><colour2 filltype=""0"" tinc1=""4"" tinc2=""0"" /><colour3 filltype=""0"" tinc1=""6"" tinc2=""0"" />" &
            "</field_colours><division type=""" & division & """ /><partition type=""" & partition & """ />" &
            If(charges = "", "", "<CHARGES>" & charges & "</CHARGES>") & "</SHIELD>"
    End Function

    Public Function Ordinary(ByVal subtype As Integer, ByVal tincture As Integer) As String
        Return "<charge type=""1"" subtype=""" & subtype & """ ><colour filltype=""0"" tinc1=""" & tincture & """ tinc2=""6"" /></charge>"
    End Function

    Public Function SubOrdinary(ByVal subtype As Integer, ByVal position As Integer, ByVal tincture As Integer) As String
        Return "<charge type=""2"" subtype=""" & subtype & """ shieldpos=""" & position & """ ><colour filltype=""0"" tinc1=""" & tincture & """ tinc2=""6"" /></charge>"
    End Function

End Module
