' Supplies code folding for a script editor that mixes markup tags with Visual Basic–style block
' keywords. The editor asks GetTokenOutliningAction about each token to learn whether it opens or
' closes a foldable block and under which key. When a block is collapsed,
' SetOutliningNodeCollapsedText finds the token where that block starts and builds the placeholder
' text by scanning forward from it. Both methods work only from token keys, token IDs and token
' text in the document, and keep no state between calls.
Imports PowerShellPlus
Imports TracerX

''' <summary>
''' Inherits the dynamic outlining language so that the two overrides below take over block
''' detection and collapsed-text generation from the base class.
''' </summary>
Public Class cSemanticParserVBScript
    Inherits ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicOutliningSyntaxLanguage

    ''' <summary>
    ''' Decides the outlining role of the current token by matching its key. A match sets
    ''' outliningKey and tokenAction through ByRef; a token whose key is not listed leaves both
    ''' untouched, so it neither opens nor closes a block.
    ''' </summary>
    Public Overrides Sub GetTokenOutliningAction(ByVal tokenStream As ActiproSoftware.SyntaxEditor.TokenStream, ByRef outliningKey As String, ByRef tokenAction As ActiproSoftware.SyntaxEditor.OutliningNodeAction)
        Dim currentToken As ActiproSoftware.SyntaxEditor.TokenBase
        ' Peek reads the current token without advancing the stream, so the editor's own scan
        ' position is not disturbed.
        currentToken = tokenStream.Peek

        On Error GoTo 0
        Select Case currentToken.Key

            Case "StartTagNameToken"
                ' The key keeps the tag text's original casing after trimming; only the comparison
                ' below is lowercased, so "Body" and "body" both match the list.
                outliningKey = tokenStream.Document.GetTokenText(currentToken).Trim
                Select Case outliningKey.ToLower
                    ' Only these tag names fold, and any other tag gets no action. This list must
                    ' stay identical to the one in the end-tag branch, or a tag could open a fold
                    ' that nothing closes.
                    Case "html", "head", "hta:application", "body", "table", _
                            "job", "package", "example", "description", _
                            "resource", "named", "unnamed", "usage", "comment"
                        tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
                End Select

            Case "EndTagDefaultToken"
                outliningKey = tokenStream.Document.GetTokenText(currentToken).Trim
                Select Case outliningKey.ToLower
                    Case "html", "head", "hta:application", "body", "table", _
                            "job", "package", "example", "description", _
                            "resource", "named", "unnamed", "usage", "comment"
                        tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End
                End Select

            Case "WithReservedWordToken"
                ' From here on, each End branch sets exactly the same key string as its Start
                ' branch, which is what lets an end token close the block opened by its matching
                ' start token. Renaming one side alone would leave blocks unclosed.
                outliningKey = "WithBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndWithReservedWordToken"
                outliningKey = "WithBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "CaseReservedWordToken"
                outliningKey = "CaseBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndCaseReservedWordToken"
                outliningKey = "CaseBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "SignatureReservedWordToken"
                outliningKey = "SignatureBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndSignatureReservedWordToken"
                outliningKey = "SignatureBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "RegionReservedWordToken"
                outliningKey = "RegionBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndRegionReservedWordToken"
                outliningKey = "RegionBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "ConstRegionReservedWordToken"
                outliningKey = "ConstRegionBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndConstRegionReservedWordToken"
                outliningKey = "ConstRegionBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "DoReservedWordToken"
                outliningKey = "DoBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndDoReservedWordToken"
                outliningKey = "DoBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End
            Case "WhileReservedWordToken"
                outliningKey = "WhileBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndWhileReservedWordToken"
                outliningKey = "WhileBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "ForReservedWordToken"
                outliningKey = "ForBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndForReservedWordToken"
                outliningKey = "ForBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "SelectReservedWordToken"
                outliningKey = "SelectBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndSelectReservedWordToken"
                outliningKey = "SelectBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "IfReservedWordToken"
                outliningKey = "IfBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndIfReservedWordToken"
                outliningKey = "IfBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "SubReservedWordToken"
                outliningKey = "SubBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndSubReservedWordToken"
                outliningKey = "SubBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "FunctionReservedWordToken"
                outliningKey = "FunctionBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndFunctionReservedWordToken"
                outliningKey = "FunctionBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "PropertyReservedWordToken"
                outliningKey = "PropertyBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndPropertyReservedWordToken"
                outliningKey = "PropertyBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "ClassReservedWordToken"
                outliningKey = "ClassBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndClassReservedWordToken"
                outliningKey = "ClassBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "InterfaceReservedWordToken"
                outliningKey = "InterfaceBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndInterfaceReservedWordToken"
                outliningKey = "InterfaceBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "EnumReservedWordToken"
                outliningKey = "EnumBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndEnumReservedWordToken"
                outliningKey = "EnumBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "StructureReservedWordToken"
                outliningKey = "StructureBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndStructureReservedWordToken"
                outliningKey = "StructureBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "ModuleReservedWordToken"
                outliningKey = "ModuleBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndModuleReservedWordToken"
                outliningKey = "ModuleBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "NamespaceReservedWordToken"
                outliningKey = "NamespaceBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndNamespaceReservedWordToken"
                outliningKey = "NamespaceBlock"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

            Case "RegionPreProcessorDirectiveStartToken"
                ' Region preprocessor directives use their own key, separate from "RegionBlock",
                ' so the two kinds of region never close each other.
                outliningKey = "RegionPreProcessorDirective"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.Start
            Case "EndRegionPreProcessorDirectiveStartToken"
                outliningKey = "RegionPreProcessorDirective"
                tokenAction = ActiproSoftware.SyntaxEditor.OutliningNodeAction.End

        End Select
    End Sub

    ''' <summary>
    ''' Builds the text shown in place of a collapsed block. It finds the token at the node's start
    ''' offset, then picks a scanning rule from that token's key. Keys not listed below leave
    ''' CollapsedText as it was.
    ''' </summary>
    Public Overrides Sub SetOutliningNodeCollapsedText(ByVal node As ActiproSoftware.SyntaxEditor.OutliningNode)
        Dim tokens As ActiproSoftware.SyntaxEditor.TokenCollection
        Dim index As Integer
        Dim currentTokenType As String

        tokens = node.Document.Tokens
        ' IndexOf with an offset returns the index of the token at that offset. That token is the
        ' keyword or tag name that opened the block, and every branch below scans from it.
        index = tokens.IndexOf(node.StartOffset)
        currentTokenType = tokens(index).Key
        On Error GoTo 0

        Select Case currentTokenType

            Case "PropertyReservedWordToken"
                Dim prop As String
                prop = String.Empty
                ' Steps past the Property keyword itself so that only the words after it are
                ' gathered.
                index += 1

                While index < tokens.Count
                    If Not tokens(index).IsWhitespace Then
                        Select Case tokens(index).ID
                            ' Tokens with IDs 9000 and 40 are skipped. A token with ID 56778 is
                            ' appended with a trailing space and the scan continues. The first
                            ' other non-whitespace token is appended and ends the scan. For
                            ' example, a 56778 token "Get" followed by the name "Value" gives "Get
                            ' Value", shown as "Property Get Value".
                            Case 9000, 40
                                ' continue
                            Case 56778
                                prop &= tokens.Document.GetTokenText(tokens(index)) & " "
                            Case Else
                                prop &= tokens.Document.GetTokenText(tokens(index))
                                Exit While
                        End Select
                    End If
                    index += 1
                End While

                ' Trim removes the trailing space left when the scan reached the end of the tokens
                ' right after a 56778 token.
                node.CollapsedText = String.Format("Property {0}", prop.Trim)
                Return

            Case "FunctionReservedWordToken", "SubReservedWordToken", _
            "ClassReservedWordToken", "InterfaceReservedWordToken", _
            "EnumReservedWordToken", "StructureReservedWordToken", _
            "ModuleReservedWordToken", "NamespaceReservedWordToken", "WithReservedWordToken"

                Dim prop As String
                prop = String.Empty
                ' Skips the opening keyword so that the first name token after it is the one
                ' picked up.
                index += 1

                While index < tokens.Count
                    If Not tokens(index).IsWhitespace Then
                        Select Case tokens(index).Key
                            ' Line terminators and the opening-parenthesis group are skipped
                            ' without ending the scan. This lets a name on a following line still
                            ' be found, and keeps a leading parenthesis out of the result.
                            Case "LineTerminatorToken"

                            Case "OpenParenthesisPatternGroup"

                            Case Else
                                ' The name replaces prop rather than being added to it, so only
                                ' one token is ever captured. For example, "Function GetValue(x)"
                                ' collapses to "Function GetValue".
                                prop = tokens.Document.GetTokenText(tokens(index))
                                Exit While
                        End Select
                    End If
                    index += 1
                End While

                ' Chooses the keyword prefix by the original start token, because the loop above
                ' has already moved index away from it.
                Select Case currentTokenType
                    Case "FunctionReservedWordToken"
                        node.CollapsedText = String.Format("Function {0}", prop.Trim)
                    Case "PropertyReservedWordToken"
                        node.CollapsedText = String.Format("Property {0}()", prop.Trim)
                    Case "SubReservedWordToken"
                        node.CollapsedText = String.Format("Sub {0}", prop.Trim)
                    Case "ClassReservedWordToken"
                        node.CollapsedText = String.Format("Class {0}", prop.Trim)
                    Case "InterfaceReservedWordToken"
                        node.CollapsedText = String.Format("Interface {0}", prop.Trim)
                    Case "EnumReservedWordToken"
                        node.CollapsedText = String.Format("Enum {0}", prop.Trim)
                    Case "StructureReservedWordToken"
                        node.CollapsedText = String.Format("Structure {0}", prop.Trim)
                    Case "ModuleReservedWordToken"
                        node.CollapsedText = String.Format("Module {0}", prop.Trim)
                    Case "NamespaceReservedWordToken"
                        node.CollapsedText = String.Format("Namespace {0}", prop.Trim)
                    Case "WithReservedWordToken"
                        node.CollapsedText = String.Format("With {0}", prop.Trim)
                End Select
                Return

            Case "StartTagNameToken"
                Dim tagName As String
                Dim tagText As String
                ' Tags other than job and resource collapse to their trimmed name alone.
                tagName = tokens.Document.GetTokenText(tokens(index)).Trim
                Select Case tagName.ToLower
                    Case "job", "resource"
                        ' The name is cleared because the loop below starts at the name token
                        ' itself, without advancing, and adds its text back.
                        tagName = ""
                        While index < tokens.Count
                            ' Adds every token's text, line terminators excepted, up to but not
                            ' including the first ">". Attributes therefore stay visible, as in
                            ' collapsing a job tag to its name followed by its attributes on one
                            ' line.
                            tagText = tokens.Document.GetTokenText(tokens(index))
                            Select Case tokens(index).Key
                                Case "LineTerminatorToken"

                                Case Else
                                    If tagText = ">" Then
                                        Exit While
                                    Else
                                        tagName &= tagText
                                    End If
                            End Select

                            index += 1
                        End While
                End Select
                node.CollapsedText = tagName

            Case "RegionPreProcessorDirectiveStartToken"
                Dim regionText As String
                regionText = String.Empty
                ' Skips the directive start token; everything up to the directive end token is the
                ' region's label.
                index += 1

                While index < tokens.Count
                    If tokens(index).Key = "PreProcessorDirectiveEndToken" Then
                        Exit While
                    Else
                        regionText &= tokens.Document.GetTokenText(tokens(index))
                    End If
                    index += 1
                End While
                regionText = regionText.Trim
                ' Removes at most one leading and one trailing double quote. For example, the
                ' collected text ` "Helpers"` trims to `"Helpers"` and then becomes Helpers.
                If regionText.StartsWith(Chr(34)) Then regionText = regionText.Substring(1)
                If regionText.EndsWith(Chr(34)) Then regionText = regionText.Substring(0, regionText.Length - 1)
                ' A directive with no label still shows a visible placeholder instead of an empty
                ' fold.
                If regionText.Length = 0 Then regionText = "..."
                node.CollapsedText = regionText.Trim

            Case "ForReservedWordToken", "IfReservedWordToken", _
            "SelectReservedWordToken", "DoReservedWordToken", "WhileReservedWordToken"
                Dim line As String
                line = String.Empty

                ' Unlike the other branches, index is not advanced first, so the keyword itself
                ' starts the collapsed line. The scan stops before a line terminator, a comment
                ' start or an IfSpecial token, none of which is included. For example, "For i = 1
                ' To 10 ' loop" collapses to "For i = 1 To 10".
                While index < tokens.Count
                    Select Case tokens(index).Key
                        Case "LineTerminatorToken", "CommentStartToken", "IfSpecialReservedWordToken"
                            Exit While
                        Case Else
                            line &= tokens.Document.GetTokenText(tokens(index))
                            ' index advances only in this branch; each stopping key leaves the
                            ' loop immediately, so an infinite loop cannot occur.
                            index += 1
                    End Select
                End While

                node.CollapsedText = line.Trim()
                Return

            Case "SignatureReservedWordToken"
                ' Signature and constant regions collapse to fixed labels and read no further
                ' tokens.
                node.CollapsedText = "Signature"

            Case "ConstRegionReservedWordToken"
                node.CollapsedText = "Constants"

            Case "RegionReservedWordToken"
                Dim member As String
                member = String.Empty
                ' Skips the region keyword; everything after it up to the first token with ID 9000
                ' becomes the label.
                index += 1

                While index < tokens.Count
                    Select Case tokens(index).ID
                        Case 9000
                            Exit While
                        Case Else
                            member &= tokens.Document.GetTokenText(tokens(index))
                    End Select
                    index += 1
                End While

                node.CollapsedText = member.Trim
                ' Falls back to "Region" when nothing but whitespace came before the stopping
                ' token, or when the tokens ran out.
                If node.CollapsedText = "" Then node.CollapsedText = "Region"

        End Select

    End Sub

End Class
