' The tests drive Windows Forms controls, which belong to one thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
