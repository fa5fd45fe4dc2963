# Sourced by stubs/start.sh and tests/run.sh after the build: starts the search-service stand-in on
# 127.0.0.1, waits until it listens, and stops it by its process id when the calling script exits.
mono stubs/GmWebSearch/bin/GmWebSearchService.dll &
service=$!
trap 'kill $service' EXIT
for _ in $(seq 100); do (echo > /dev/tcp/127.0.0.1/8731) 2>/dev/null && break; sleep 0.2; done
