' Declares an empty public class, with Option Strict Off allowing implicit narrowing conversions.
Option Strict Off
Option Explicit On
Public Class CLS_AddendaMabeDAO


End Class
