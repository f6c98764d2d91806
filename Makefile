# Builds every project and stand-in into bin/, then runs the tests under a virtual X display.
NUGET_PACKAGES ?= $(HOME)/.nuget/packages
XUNIT = $(NUGET_PACKAGES)/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
# The handheld's DLLs, under the names Mono looks for beside CN3.exe.
NATIVE = bin/libicmp.so bin/libICMP.so bin/libCoreDll.so bin/libcoredll.so bin/lib80211API.so

build:
	dotnet build CN3.slnx
	$(MAKE) $(NATIVE)

bin/libicmp.so bin/libICMP.so: stubs/native/icmp.c
bin/libCoreDll.so: stubs/native/clock.c
bin/libcoredll.so: stubs/native/sound.c
bin/lib80211API.so: stubs/native/wlan80211.c
$(NATIVE):
	gcc -shared -fPIC -O2 -Wall -o $@ $<

test: build
	cd bin && MONO_IOMAP=all xvfb-run -a mono $(XUNIT) CN3.Tests.dll -noappdomain

.PHONY: build test
