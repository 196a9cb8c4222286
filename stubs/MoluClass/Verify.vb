' Stand-in for the vendor's licence server, which can't be had: it always refuses. Vali answers
' "not a paying user, not a partner" and OverDay "no evaluation days left"; nothing makes it answer
' otherwise.
Public Class Verify
    Public Event reVip(isVip As Boolean, isPartner As Boolean)
    Public Event ReOver(daysLeft As Integer)

    Public Sub Vali()
        RaiseEvent reVip(False, False)
    End Sub

    Public Sub OverDay()
        RaiseEvent ReOver(0)
    End Sub
End Class
