' Stand-in for the PTT loyalty feature library (POSManagePTTFeature): another system, not to be had here.
' A Structure, because the caller sets a field on a shared variable that nothing creates.

Namespace POSManagePTTFeature

    Public Structure POSManagePTTFeature
        Public HasLoyaltyFeature As Boolean
    End Structure

End Namespace
