# Sourced by the start and test commands, with $root set to the program folder: what Mono needs
# here to run the launcher as on Windows.
# Paths with backslashes, as the code builds them, are taken as folder separators.
export MONO_IOMAP=all
# The stand-ins for the Windows DLLs, and explorer.
export LD_LIBRARY_PATH="$root/stubs/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export PATH="$root/stubs/bin:$PATH"
# The user's folder, as Windows sets it.
export USERPROFILE="${USERPROFILE:-$HOME}"
# Image.FromFile hands the raw "data\skins\select_fram.png" to libgdiplus, past MONO_IOMAP.
ln -sfn data/skins/select_fram.png "$root/data\\skins\\select_fram.png"
