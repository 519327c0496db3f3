' The tests drive Windows Forms dialogs and the one shared Project, one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
