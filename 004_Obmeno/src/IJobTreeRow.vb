' Contract for job tree rows that refresh their details and expand, collapse or size themselves.
Namespace Obmeno
Public Interface IJobTreeRow
    Sub UpdateBasicDetails()
    Sub UpdateComplexDetails()

    Sub DoFirstExpand()
    Sub SetCollpased()
    Sub SetExpanded()
    Sub SetControlHeight()

    Sub ToggleExpandedState()
    Sub Expand()
    Sub Collapse()
End Interface
End Namespace
