' Defines the SystemMessage class, which has no members.
Imports CAP.Model.Domain


Public Class SystemMessage


End Class
