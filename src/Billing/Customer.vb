' Declares the public Customer class, which has no members, within the Billing namespace.
Namespace Billing
Public Class Customer
End Class
End Namespace
