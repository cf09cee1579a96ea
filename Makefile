# Builds the stand-in for HandWrite.dll (stubs/HandWrite) and the three samples, with the
# stand-in, its dictionary and its help file beside each exe; `make test` also runs the tests.
STUB = stubs/HandWrite
OUT = bin/Debug/net48
PROGRAMS = 001_ConsoleApplication1 002_1V2 003_2V1
XUNIT = $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe

all: $(STUB)/libHandWrite.so $(STUB)/HandWrite_dll仕様書.chm
	for p in $(PROGRAMS); do dotnet build $$p/src && cp $^ $(STUB)/HandWrite.dic $$p/src/$(OUT)/ || exit 1; done

$(STUB)/libHandWrite.so: $(STUB)/HandWrite.c
	gcc -shared -fPIC -O2 -Wall -o $@ $< -lm

$(STUB)/HandWrite_dll仕様書.chm: $(STUB)/HandWrite.hhp $(STUB)/HandWrite.html
	cd $(STUB) && chmcmd HandWrite.hhp

test: all
	for p in $(PROGRAMS); do dotnet build $$p/tests || exit 1; done
	LANG=ja_JP.UTF-8 xvfb-run -a sh -c 'openbox & mono $(XUNIT) $(PROGRAMS:%=%/tests/$(OUT)/*.Tests.dll) -parallel none'
