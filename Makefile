# Builds the library, the example and the tests; runs the tests and the example under Mono.
# The tests and the example need an X display and a printer: `services` starts Xvfb on the local
# display DISPLAY names (:99 by default) unless a server answers there, waits until one answers,
# and starts CUPS with the CUPS-PDF queue "PDF".
ifeq ($(DISPLAY),)
DISPLAY = :99
endif
export DISPLAY
NUGET_PACKAGES ?= $(HOME)/.nuget/packages
XUNIT = $(NUGET_PACKAGES)/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
OUT = bin/Debug/net48
# the display without its screen, and true when an X server answers on it (a socket left by a
# stopped server does not)
XSERVER = $(firstword $(subst ., ,$(DISPLAY)))
X_UP = python3 -c 'import socket; socket.socket(socket.AF_UNIX).connect("/tmp/.X11-unix/X$(patsubst :%,%,$(XSERVER))")' 2>/dev/null

.PHONY: build services test example

build:
	gcc -shared -fPIC -Wall -o 001_Brarevia/stubs/libuser32gdi32.so 001_Brarevia/stubs/user32gdi32.c -lX11 -lgdiplus
	dotnet build -nologo -v q 001_Brarevia/example/Example.vbproj
	dotnet build -nologo -v q 001_Brarevia/tests/Tests.vbproj

services:
	@case "$(DISPLAY)" in :*) $(X_UP) || (Xvfb $(XSERVER) -screen 0 1280x1024x24 >/dev/null 2>&1 &); \
	  for i in $$(seq 300); do $(X_UP) && break; sleep 0.2; done;; esac
	@pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
	@for i in $$(seq 300); do lpstat -r >/dev/null 2>&1 && break; sleep 0.2; done
	@lpstat -p PDF >/dev/null 2>&1 || { lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E && lpadmin -d PDF; }

test: build services
	cd 001_Brarevia/tests/$(OUT) && mono $(XUNIT) Tests.exe -noshadow

# make example ARGS="listbox items.txt" (see 001_Brarevia/example/Program.vb for the kinds)
example: build services
	cd 001_Brarevia/example/$(OUT) && mono Example.exe $(ARGS)
