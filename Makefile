# BriviLia.Common のビルドとテスト（Mono 上、stubs/ の代替を含む）
export MONO_IOMAP := all
export MONO_REGISTRY_PATH := $(CURDIR)/bin/registry
export LD_LIBRARY_PATH := $(CURDIR)/stubs/bin

test: stubs/bin/libunlha32.dll.so stubs/bin/libuser32.dll.so
	rm -rf $(MONO_REGISTRY_PATH)
	dotnet build examples
	xvfb-run -a dotnet test tests

example:
	dotnet build examples
	mono examples/bin/Debug/net48/BriviLiaCommon.Example.exe

stubs/bin/libunlha32.dll.so: stubs/unlha32/unlha32.c
	mkdir -p stubs/bin
	gcc -shared -fPIC -I/usr/include/liblhasa-1.0 -o $@ $< -llhasa

stubs/bin/libuser32.dll.so: stubs/user32/user32.c
	mkdir -p stubs/bin
	gcc -shared -fPIC -o $@ $< -lXtst -lX11

.PHONY: test example
