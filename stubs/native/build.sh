#!/bin/bash
# Builds the native stand-in library libwinstub.so (see winstub.c).
cd "$(dirname "$0")" && gcc -shared -fPIC -O2 -o libwinstub.so winstub.c
