' 画面はひとつのプロセスで順に動かす（共通オブジェクトを共有するため）
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
