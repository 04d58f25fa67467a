' Writes fixed defaults into the input record at ActualPos whenever ReadTable is called, replacing
' whatever that record held before.
Option Strict On
Option Explicit On
Imports PELNEDOR.PUBLIC_DEFS
Imports ClsDefColl
Imports System.Data
Imports ClsReadTabRecord_ELLELIA

Module WTAB_VARIE

  Dim FanTyp, SizeIdx, CoilIdx, CoilTypeIdx As Short
  Dim XLS_tb As DataTable
  Dim RowPos As Short


  Public Sub ReadTable()

    ReadDefaults()


  End Sub '1 ReadTable


  Private Sub ReadDefaults()


    'DEFAULT TO FORCE 
    inp(ActualPos).Risc.PS = 3000
    inp(ActualPos).Risc.PSI = CSng(inp(ActualPos).Risc.PS / 0.86)
    inp(ActualPos).Raff.PR = 2000
    inp(ActualPos).Raff.PRI = CSng(inp(ActualPos).Raff.PR / 0.86)
    inp(ActualPos).Raff.PS = 1500
    inp(ActualPos).Raff.PSI = CSng(inp(ActualPos).Raff.PS / 0.86)

    inp(ActualPos).Esecuz = 1
    ' Users recognised as CARRIER get Esecuz 0 instead of the usual 1.
    If IsUser("CARRIER") Then inp(ActualPos).Esecuz = 0

    inp(ActualPos).FanType = 1
    inp(ActualPos).NumOfCoils = 1
    inp(ActualPos).QualiFun = 3
    inp(ActualPos).ResaMax = 1
    inp(ActualPos).speed = 2
    inp(ActualPos).WaterDat = 2
    inp(ActualPos).GlycolConcIdx = 0
    inp(ActualPos).ExtPressIdx = 0
    inp(ActualPos).AirDat = 1
    inp(ActualPos).NumUnit = 1

  End Sub  '2 ReadDefaults


End Module
