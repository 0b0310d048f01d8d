' The add-in keeps its state in GlobalFunction and shows modal forms: one test at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
