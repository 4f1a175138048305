# Sourced by start.sh and test.sh: the stand-ins of stubs/ first on PATH and mapped by dllmap,
# Windows paths with backslashes under Mono, and the place of the msiexec stand-in, where the
# program looks for Windows' System folder's msiexec.exe under Mono.
export PATH="$PWD/stubs:$PWD/stubs/bin:$PATH" LD_LIBRARY_PATH="$PWD/stubs/bin" MONO_IOMAP=all
ln -sf "$PWD/stubs/msiexec" /msiexec.exe
