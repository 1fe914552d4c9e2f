' Stand-in for the outside costing library: ClsSql creates a CostClass as its field ClsCost and
' calls no member of it, so it has none.
Namespace Costing.CostingClass.pRoMiSeCosting
    Public Class CostClass
    End Class
End Namespace
