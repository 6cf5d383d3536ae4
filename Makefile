# BriviLia.Common のビルドとテスト（Mono 上、stubs/ の代替を含む）
export MONO_IOMAP := all
export MONO_REGISTRY_PATH := $(CURDIR)/bin/registry

test:
	rm -rf $(MONO_REGISTRY_PATH)
	dotnet test tests

example:
	dotnet build examples
	mono examples/bin/Debug/net48/BriviLiaCommon.Example.exe

.PHONY: test example
