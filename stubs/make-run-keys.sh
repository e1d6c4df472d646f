#!/bin/sh
# Stand-in for the Windows host: every Windows machine has the two Run keys that setupz3 writes
# into, Mono's own registry does not. This makes both, empty, where Mono keeps its registry: a
# folder a key, names in lower case, CurrentUser under the user's home and LocalMachine under
# /etc/mono/registry, which only root may write, as only an administrator may write HKLM.
run=software/microsoft/windows/currentversion/run
mkdir -p "$HOME/.mono/registry/CurrentUser/$run"
mkdir -p "/etc/mono/registry/LocalMachine/$run" || echo "No HKLM Run key: installing for everyone needs root." >&2
