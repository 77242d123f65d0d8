BOARD = /tmp/78k0
EXE = src/bin/Debug/net48/78kMon5.exe
MONO = LD_PRELOAD=$(CURDIR)/stubs/kernel32.so xvfb-run -a mono
XUNIT = $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
BOARD_UP = stubs/board $(BOARD) & trap "kill $$!" EXIT; sleep 0.2;

test: stubs/board stubs/kernel32.so
	dotnet build tests
	$(BOARD_UP) BOARD=$(BOARD) $(MONO) $(XUNIT) tests/bin/Debug/net48/Tests.dll

run: stubs/board stubs/kernel32.so
	dotnet build src
	test -f $(EXE:.exe=.ini) || printf '[Port]\nName=$(BOARD)\n' > $(EXE:.exe=.ini)
	$(BOARD_UP) $(MONO) $(EXE)

stubs/board: stubs/board.c
	gcc -o $@ $< -lutil

stubs/kernel32.so: stubs/kernel32.c
	gcc -shared -fPIC -o $@ $< -ldl

.PHONY: test run
