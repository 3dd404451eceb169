# Sourced by start.sh and by the test command: the environment under which the program runs on
# Mono here. The stand-in library (libkernel32.so, from kernel32.c) is preloaded, backslashes in
# the program's own paths are mapped, and Mono gets Debian's /etc/mono/config with the legacy
# unhandled exception policy added (Mono's OleDbConnection throws from its finalizer, which would
# otherwise end the whole process).
stubs_dir=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
export LD_PRELOAD="$stubs_dir/libkernel32.so${LD_PRELOAD:+:$LD_PRELOAD}"
export MONO_IOMAP=all
export MONO_CONFIG="$stubs_dir/mono.config"
sed 's#</configuration>#<runtime><legacyUnhandledExceptionPolicy enabled="1"/></runtime>\n</configuration>#' \
    /etc/mono/config > "$MONO_CONFIG"
