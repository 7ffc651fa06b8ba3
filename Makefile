# make build: the stand-ins, the help file, the program and its tests.
# make test: build, then run the tests under Xvfb.   make run: start the program (run.sh).
build:
	$(MAKE) -C stubs/mp4v2
	cd help && chmcmd MovieLibrary.hhp
	dotnet build stubs/update-server/UpdateServer.vbproj
	dotnet build tests/MovieLibrary.Tests.vbproj

test: build
	@# HOME is a folder of the tests, so their settings (~/.mono/registry) are not the user's.
	rm -rf /tmp/movielibrary-tests && mkdir -p /tmp/movielibrary-tests && \
	  DOTNET_CLI_HOME=$(HOME) HOME=/tmp/movielibrary-tests LD_LIBRARY_PATH=$(CURDIR)/tests/bin/Debug/net48 MONO_IOMAP=all \
	  xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests/MovieLibrary.Tests.vbproj --no-build

run:
	./run.sh

.PHONY: build test run
