' Raises Boolean events for the visibility and the enabled state of placing an order.
Namespace Interfaces
Public Interface IChangeOrderButtonState

    Event OnPlaceOrderVisibilty(ByVal e As Boolean)
    Event OnPlaceOrderEnable(ByVal e As Boolean)

End Interface

End Namespace
