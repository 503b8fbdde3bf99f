STUB = stubs/libuser32.so
MONO_ENV = LD_PRELOAD=$(CURDIR)/$(STUB)

$(STUB): stubs/user32.c
	gcc -shared -fPIC -O2 -Wall -o $@ $< -lX11

run: $(STUB)
	dotnet build src
	$(MONO_ENV) mono src/bin/Debug/net48/TestLockApp.exe

test: $(STUB)
	xvfb-run -a env $(MONO_ENV) dotnet test tests

.PHONY: run test
