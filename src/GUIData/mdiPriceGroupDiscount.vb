Option Strict Off
Option Explicit On
''' <summary>
''' The editor of a discount price group: the price group editor, which shows the group's prices
''' by ticket and customer type whatever the group's type.
''' </summary>
Friend Class mdiPriceGroupDiscount
	Inherits mdiPriceGroupDescribed
End Class
