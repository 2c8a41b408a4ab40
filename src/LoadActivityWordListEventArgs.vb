' Defines an event-argument class that carries no data beyond System.EventArgs.
Option Explicit On 
Option Strict On

Imports System

Public Class LoadActivityWordListEventArgs
    Inherits System.EventArgs

End Class
