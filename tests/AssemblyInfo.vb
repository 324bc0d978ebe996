' The site's tests share one running site and its Shared state (Services.IsSessionExpire): run them one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
