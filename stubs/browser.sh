#!/bin/sh
# Stand-in for the browser that opens the FAQ page: logs its name and arguments to standin.log
echo "$0 $*" >> "$Temp/standin.log"
