' The jobs under test share WinForms state (Application, Globals), so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
