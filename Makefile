# Builds the kernel32 stand-in (stubs/), the library, its tests and the example; runs them under
# Mono, with backslash paths resolved by MONO_IOMAP and the stand-in found through LD_LIBRARY_PATH.
export MONO_IOMAP := all
export LD_LIBRARY_PATH := $(CURDIR)/stubs$(if $(LD_LIBRARY_PATH),:$(LD_LIBRARY_PATH))

stubs/libkernel32.so: stubs/kernel32.c
	gcc -shared -fPIC -Wall -o $@ $< -liniparser

test: stubs/libkernel32.so
	dotnet build example
	timeout 10m xvfb-run -a dotnet test tests

run: stubs/libkernel32.so
	dotnet build example
	$(if $(DISPLAY),,xvfb-run -a) mono example/bin/Debug/net48/example.exe

.PHONY: test run
