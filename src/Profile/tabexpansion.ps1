# Tab expansion for the console: completes the last word of the line with the
# completions PowerShell itself offers.
function TabExpansion([string] $line, [string] $lastWord)
{
    $result = TabExpansion2 -inputScript $line -cursorColumn $line.Length
    foreach ($match in $result.CompletionMatches)
    {
        $match.CompletionText
    }
}
