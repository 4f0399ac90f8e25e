#!/bin/sh
# The tests' browser: xdg-open hands it the address, and it keeps it in the tests' home.
echo "$1" >> "$HOME/browser.log"
