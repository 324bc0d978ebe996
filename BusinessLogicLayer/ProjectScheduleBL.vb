' Declares the ProjectScheduleBL class, which has no fields or methods.
Imports DataAccessLayer
Imports HighriseEntityFramework
Public Class ProjectScheduleBL

End Class
