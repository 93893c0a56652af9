' The tests share WinForms state and the program's settings, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
