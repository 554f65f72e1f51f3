#!/bin/bash
# Builds every part into out/. With "test": then runs all tests, with an SMTP server on
# 127.0.0.1 and the windows under Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build galroTix.slnx -nologo -v q -clp:NoSummary
[ "$1" = test ] || exit 0

export TEST_SMTP_PORT=2525 TEST_MAILDIR="$(mktemp -d)/mail"
/usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:$TEST_SMTP_PORT -c aiosmtpd.handlers.Mailbox "$TEST_MAILDIR" &
SMTP=$!
trap 'kill $SMTP' EXIT
sleep 1
RUNNER=$(ls -d ~/.nuget/packages/nunit.consolerunner/*/tools/nunit3-console.exe | tail -1)
set +e
xvfb-run -a -s "-screen 0 1024x768x24" mono "$RUNNER" tests/bin/tests.exe --noresult --labels=Before | tee /tmp/nunit.out
RC=${PIPESTATUS[0]}
grep -E "^\s+Test Count:" /tmp/nunit.out | sed -E 's/.*Passed: ([0-9]+), Failed: ([0-9]+).*/\1 passed, \2 failed/'
exit $RC
