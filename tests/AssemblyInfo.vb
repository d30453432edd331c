' Later WinForms tests share one UI thread and one display, so tests never run in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
