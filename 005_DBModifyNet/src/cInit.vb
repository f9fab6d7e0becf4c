' Keeps one shared PriroZo.cDatabase, created on first use of cInit, for this assembly's code.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic

Public Class cInit
    Private Shared mocDatabase As New PriroZo.cDatabase

    Friend Shared ReadOnly Property Database() As PriroZo.cDatabase
        Get
            ' Every call returns the same instance, so all callers share its state.
            Database = mocDatabase
        End Get
    End Property


End Class
