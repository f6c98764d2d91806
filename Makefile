# Builds every project and stand-in into bin/, then runs the tests under a virtual X display.
NUGET_PACKAGES ?= $(HOME)/.nuget/packages
XUNIT = $(NUGET_PACKAGES)/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe

build:
	dotnet build CN3.slnx

test: build
	cd bin && MONO_IOMAP=all xvfb-run -a mono $(XUNIT) CN3.Tests.dll -noappdomain

.PHONY: build test
