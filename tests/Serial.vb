' The tests share Windows Forms' message loop and the working directory, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
